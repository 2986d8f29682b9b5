' Handles the events of the service-item editor on the service order form: it loads branch decimal
' settings, looks up the technician and sets the commission, checks the hour fields and keeps the
' discount percentage and discount value in step. Most Validating handlers first compare the field
' with txt_DescCampo and return early when they match, so the work below runs only when the text
' has changed. The hour handlers clear the X_Calculou_Horas flags for their period on every
' change. Almost every handler calls the shared Formata_Campos after it changes a value. Errors go
' to Trata_Erros with the method name, and field messages go through Provider_Erro.
Imports System.ComponentModel
Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the two decimal-place settings for the current company and branch, then applies them
    ''' as the "n" number format of the NR_QUANTIDADE and VL_UNITARIO grid columns, so grid display
    ''' follows the branch setting.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()

        Try

            ' DoEvents lets the status label repaint before the query blocks the UI thread.
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            System.Windows.Forms.Application.DoEvents()

            Dim TbDadosConfig_Filial As New ADODB.Recordset
            Dim SQL As String
            With TbDadosConfig_Filial
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real row count, which the
                ' check below relies on; a server cursor can report -1.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                SQL = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbDadosConfig_Filial, SQL)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    ' IsNumeric keeps a NULL or non-numeric column from being assigned, so in that
                    ' case the variable keeps whatever value it already had.
                    If IsNumeric(TbDadosConfig_Filial.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) = True Then
                        Numero_Casas_Decimais_Quantidade = TbDadosConfig_Filial.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                    End If
                    If IsNumeric(TbDadosConfig_Filial.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) = True Then
                        Numero_Casas_Decimais_Vl_Unitario = TbDadosConfig_Filial.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                    End If
                Else
                    ' With no branch row, both settings fall back to two decimal places.
                    Numero_Casas_Decimais_Quantidade = 2
                    Numero_Casas_Decimais_Vl_Unitario = 2
                End If
                ' A count of zero or less leaves the column's existing format untouched; for
                ' example, a count of 3 gives "n3", so 1.5 is shown as 1.500.
                If Numero_Casas_Decimais_Quantidade > 0 Then
                    dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & CStr(Numero_Casas_Decimais_Quantidade)
                End If
                If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                    dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & CStr(Numero_Casas_Decimais_Vl_Unitario)
                End If

                .Close()
            End With
            TbDadosConfig_Filial = Nothing

        Catch EX As Exception
            ' The method name is appended so the error report shows which routine failed.
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Tecnico_GotFocus(sender As Object, e As EventArgs) Handles txt_Tecnico.GotFocus

        ' Focus entry and exit for each field go to the shared ComFocus and SemFocus helpers, and
        ' ComFocus receives the field's hint text.
        ComFocus(txt_Tecnico, "Código do Técnico.", 1)

    End Sub

    Private Sub txt_Tecnico_LostFocus(sender As Object, e As EventArgs) Handles txt_Tecnico.LostFocus

        SemFocus(txt_Tecnico, 1)

    End Sub

    Private Sub txt_Tecnico_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tecnico.KeyPress

        ' The character that is inserted is the one whose code Numeros returns for the typed code,
        ' so Numeros decides which keys this field accepts.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Tecnico_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tecnico.KeyDown

        Try
            ' CHAMA FUNCAO DE PESQUISAR ENTIDADE ATRAVES DE ATALHO (F1)
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search key opens the same technician lookup as the button, and the key event
                ' arguments are passed through as EventArgs.
                btn_Tecnico_Click(sender, e)
            End If

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' A non-numeric code is flagged, but e.Cancel is not set here, so focus may still leave the
    ''' field; only a numeric code that is not found keeps focus.
    ''' </summary>
    Private Sub txt_Tecnico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tecnico.Validating

        Try

            ' VERIFICA SE CAMPO DIGITADO EH NUMERICO.
            If IsNumeric(txt_Tecnico.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
                lbl_Tecnico.Text = ""
            End If

            ' An unchanged code skips the lookup. A non-numeric unchanged code has already been
            ' flagged above.
            If txt_Tecnico.Text = txt_DescCampo Then
                'VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If

            If IsNumeric(txt_Tecnico.Text) = True Then

                ' VERIFICA EXISTENCIA DA ENTIDADE
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Técnico."
                System.Windows.Forms.Application.DoEvents()

                Dim TbDadosAutoEntidades As New ADODB.Recordset
                Dim SQL As String
                With TbDadosAutoEntidades
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The lookup accepts only entities with X_FUNCIONARIO = 1, and
                    ' Get_Filtro_Entidade_Filial adds a branch filter for this form.
                    SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, PR_COMISSAO_SERV, X_VENDEDOR FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Tecnico.Text & " AND X_FUNCIONARIO = 1" & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbDadosAutoEntidades, SQL)
                    SQL = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Nenhuma Entidade com este Código.")
                        ' Cancelling the Validating event keeps focus on the field until a valid
                        ' employee code is typed.
                        e.Cancel = True
                    Else
                        ' For a seller with a positive PR_COMISSAO_SERV (for example 5), that rate
                        ' is used. If the rate is zero, the default Pr_Comissao_Vendedor is used
                        ' only when it is above "0,00"; otherwise the field keeps its current
                        ' text. A non-seller always gets the default.
                        If .Fields("X_VENDEDOR").Value = True Then
                            If CDbl(.Fields("PR_COMISSAO_SERV").Value) > 0 Then
                                txt_PrComissao.Text = .Fields("PR_COMISSAO_SERV").Value
                            ElseIf Pr_Comissao_Vendedor > "0,00" Then
                                txt_PrComissao.Text = Pr_Comissao_Vendedor
                            End If
                        Else
                            txt_PrComissao.Text = Pr_Comissao_Vendedor
                        End If
                        lbl_Tecnico.Text = .Fields("DS_ENTIDADE").Value
                        ' An empty message clears the error icon that an earlier failed attempt
                        ' may have set.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "")
                    End If
                    .Close()
                End With
                TbDadosAutoEntidades = Nothing
            Else
                'CASO SEJA NULO APRESENTA UMA MENSAGEM DE ERRO PERSONALIZADA
                lbl_Tecnico.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
            End If

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Tecnico_Click(sender As Object, e As EventArgs) Handles btn_Tecnico.Click

        Try
            ' FAZ A PESQUISA DE ENTIDADES
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "")

            ' After the search returns, a commission still at "0,00" is replaced by the default
            ' seller commission.
            If txt_PrComissao.Text = "0,00" Then
                txt_PrComissao.Text = Pr_Comissao_Vendedor
            End If

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus

        ' The hint marks this text as additional product information for the NF-e.
        ComFocus(txt_OBS, "Informações Adicionais do Produto. [NF-e]", 0)

    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus

        SemFocus(txt_OBS, 1)

    End Sub

    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown

        ' Only Enter without exactly the Control modifier triggers a save; Ctrl+Enter does nothing
        ' here. The prompt defaults to the second button (No), so pressing Enter twice does not
        ' confirm by accident.
        If e.Modifiers <> Keys.Control Then
            If (e.KeyCode = Keys.Enter) Then

                If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    ' VERIFICO SE JA EXISTE DEV. OU NF VINCULADO AO PEDIDO POR NUMERO.
                    If IsNumeric(ed_Pedido.Text) Then
                        Dim NF_Vinculada As String = ""
                        ' This gets the fiscal receipt number from TBL_PDV linked to this order
                        ' number; a numeric result means a receipt already exists and the item
                        ' must not be changed.
                        NF_Vinculada = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Pedido.Text, "", "", False)
                        If IsNumeric(NF_Vinculada) Then
                            MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & NF_Vinculada, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            ' LOCALIZO O NUMERO DO VENDA.
                            If IsNumeric(ed_Pedido.Text) Then
                                ' Localizar takes no argument, so Codigo_Pesquisado must be set
                                ' first to reload the current order and throw away the edit.
                                Codigo_Pesquisado = CLng(ed_Pedido.Text)
                                Call Localizar()
                            End If
                            Exit Sub
                        End If
                    End If
                    ' The save is reached when the order number is not numeric or when no numeric
                    ' receipt number was found.
                    Call Gravar(0)
                End If
            End If
        End If

    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    Private Sub txt_PrComissao_GotFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.GotFocus

        ComFocus(txt_PrComissao, "Percentual de Comissão.", 0)

    End Sub

    Private Sub txt_PrComissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrComissao.KeyPress

        ' NumerosD gets both the key code and the text already in the focused control, so whether
        ' a key is accepted can depend on what has been typed so far.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

    Private Sub txt_PrComissao_LostFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.LostFocus

        SemFocus(txt_PrComissao, 1)

    End Sub

    Private Sub txt_PrComissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrComissao.Validating

        Try

            ' An unchanged percentage skips reformatting.
            If txt_PrComissao.Text = txt_DescCampo Then Exit Sub
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Hora_Inicio_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.GotFocus

        ComFocus(txt_Hora_Inicio, "Hora de Início do Serviço.", 0)

    End Sub

    Private Sub txt_Hora_Inicio_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio.LostFocus

        SemFocus(txt_Hora_Inicio, 1)

    End Sub

    Private Sub txt_Hora_Inicio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Inicio.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Hora_Inicio_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Inicio.Validating

        Try

            If txt_Hora_Inicio.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If

            ' Any change to the start hour clears X_Calculou_Horas, so whatever depends on that
            ' flag has to run again.
            X_Calculou_Horas = False
            If Trim(txt_Hora_Inicio.Text) <> "" Then
                ' When Format_Hora rejects the value, validation is cancelled and the method
                ' leaves before Formata_Campos; an empty value is allowed and its error is
                ' cleared.
                If Not Format_Hora(txt_Hora_Inicio, txt_Hora_Inicio.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Hora_Inicio, "")
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_HrFim_GotFocus(sender As Object, e As EventArgs) Handles txt_HrFim.GotFocus

        ComFocus(txt_HrFim, "Hora Fim do Serviço.", 0)

    End Sub

    Private Sub txt_HrFim_LostFocus(sender As Object, e As EventArgs) Handles txt_HrFim.LostFocus

        SemFocus(txt_HrFim, 1)

    End Sub

    Private Sub txt_HrFim_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_HrFim.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_HrFim_Validating(sender As Object, e As CancelEventArgs) Handles txt_HrFim.Validating

        Try

            If txt_HrFim.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If

            ' Unlike the start hour, a rejected end hour still runs Formata_Campos, and an empty
            ' end hour does not clear an earlier error.
            X_Calculou_Horas = False
            If Trim(txt_HrFim.Text) <> "" Then
                If Not Format_Hora(txt_HrFim, txt_HrFim.Text) Then
                    e.Cancel = True
                End If
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Detalhamento_Informacao_Adicional_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Informacao_Adicional.Click

    End Sub

    Private Sub btn_TabelaPreco_Click(sender As Object, e As EventArgs) Handles btn_TabelaPreco.Click

        Try

            Dim Valor_Anterior As String
            ' The old unit value is kept so the code can tell whether the price-table search
            ' changed it.
            Valor_Anterior = txt_VlUnitario.Text

            ' SE NAO HOUVER CODIGO EH PORQUE NAO HOUVE CLIQUE NO BOTAO ANTERIOR (PRODUTO)
            If IsNumeric(txt_Servico.Text) = False Then
                Exit Sub
            End If

            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")

            If Valor_Anterior <> txt_VlUnitario.Text Then

                Dim Codigo_Tabela_Preco_Anterior As String
                Codigo_Tabela_Preco_Anterior = ""

                ' The current price-table code is saved before validation, because the unit-value
                ' validation runs next and could overwrite the label.
                If IsNumeric(lbl_Tabela_Preco.Text) Then
                    Codigo_Tabela_Preco_Anterior = lbl_Tabela_Preco.Text
                End If

                ' Setting txt_DescCampo to the old value makes txt_VlUnitario_Validating see a
                ' change and do its full processing instead of returning early.
                txt_DescCampo = Valor_Anterior
                Call txt_VlUnitario_Validating(Me, New CancelEventArgs)

                ' The saved table code is put back only when one was numeric before the search.
                If IsNumeric(Codigo_Tabela_Preco_Anterior) Then
                    lbl_Tabela_Preco.Text = Codigo_Tabela_Preco_Anterior
                End If
            End If

            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Hora_Inicio_Manha_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio_Manha.GotFocus

        ComFocus(txt_Hora_Inicio_Manha, "Hora de Início Manhã.", 0)

    End Sub

    Private Sub txt_Hora_Inicio_Manha_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio_Manha.LostFocus

        SemFocus(txt_Hora_Inicio_Manha, 1)

    End Sub

    Private Sub txt_Hora_Inicio_Manha_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Inicio_Manha.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Hora_Inicio_Manha_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Inicio_Manha.Validating

        Try

            If Me.txt_Hora_Inicio_Manha.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If

            ' Morning-period changes clear only X_Calculou_Horas_Periodo_Manha, so the afternoon
            ' and overall flags are untouched.
            X_Calculou_Horas_Periodo_Manha = False
            If Trim(txt_Hora_Inicio_Manha.Text) <> "" Then
                ' A rejected morning start cancels validation and returns before formatting; an
                ' empty value clears the field's error.
                If Not Format_Hora(txt_Hora_Inicio_Manha, txt_Hora_Inicio_Manha.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Hora_Inicio_Manha, "")
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Hora_Fim_Manha_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Fim_Manha.GotFocus

        ComFocus(txt_Hora_Fim_Manha, "Hora Fim Manhã.", 0)

    End Sub

    Private Sub txt_Hora_Fim_Manha_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Fim_Manha.LostFocus

        SemFocus(txt_Hora_Fim_Manha, 1)

    End Sub

    Private Sub txt_Hora_Fim_Manha_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Fim_Manha.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Hora_Fim_Manha_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Fim_Manha.Validating

        Try

            If txt_Hora_Fim_Manha.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If

            ' A rejected morning end cancels validation but still formats, and an empty value
            ' leaves any existing error icon.
            X_Calculou_Horas_Periodo_Manha = False
            If Trim(txt_Hora_Fim_Manha.Text) <> "" Then
                If Not Format_Hora(txt_Hora_Fim_Manha, txt_Hora_Fim_Manha.Text) Then
                    e.Cancel = True
                End If
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Hora_Inicio_Tarde_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio_Tarde.GotFocus

        ComFocus(txt_Hora_Inicio_Tarde, "Hora de Início Tarde.", 0)

    End Sub

    Private Sub txt_Hora_Inicio_Tarde_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Inicio_Tarde.LostFocus

        SemFocus(txt_Hora_Inicio_Tarde, 1)

    End Sub

    Private Sub txt_Hora_Inicio_Tarde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Inicio_Tarde.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Hora_Inicio_Tarde_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Inicio_Tarde.Validating

        Try

            If txt_Hora_Inicio_Tarde.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If
            ' Afternoon-period changes clear only X_Calculou_Horas_Periodo_Tarde.
            X_Calculou_Horas_Periodo_Tarde = False

            If Trim(txt_Hora_Inicio_Tarde.Text) <> "" Then
                ' A rejected afternoon start cancels validation and returns early; an empty value
                ' clears the field's error.
                If Not Format_Hora(txt_Hora_Inicio_Tarde, txt_Hora_Inicio_Tarde.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Hora_Inicio_Tarde, "")
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Hora_Fim_Tarde_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Fim_Tarde.GotFocus

        ComFocus(txt_Hora_Fim_Tarde, "Hora Fim Tarde.", 0)

    End Sub

    Private Sub txt_Hora_Fim_Tarde_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Fim_Tarde.LostFocus

        SemFocus(txt_Hora_Fim_Tarde, 1)

    End Sub

    Private Sub txt_Hora_Fim_Tarde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Fim_Tarde.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Hora_Fim_Tarde_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Fim_Tarde.Validating

        Try

            If txt_Hora_Fim_Tarde.Text = txt_DescCampo Then
                ' VERIFICA SE HOUVE MUDANCA DE INFORMACAO NO CAMPO.
                Exit Sub
            End If
            ' A rejected afternoon end cancels validation but still formats; an empty value does
            ' not clear an error.
            X_Calculou_Horas_Periodo_Tarde = False

            If Trim(txt_Hora_Fim_Tarde.Text) <> "" Then
                If Not Format_Hora(txt_Hora_Fim_Tarde, txt_Hora_Fim_Tarde.Text) Then
                    e.Cancel = True
                End If
            End If
            Formata_Campos()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.GotFocus

        ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)

    End Sub

    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.LostFocus

        SemFocus(txt_PrDesconto, 1)

    End Sub

    Private Sub txt_PrDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrDesconto.Validating

        ' This handler has no Try block, so a conversion error in the arithmetic below is not sent
        ' to Trata_Erros.
        If txt_PrDesconto.Text <> txt_DescCampo Then

            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
            ' Formatting runs before the limit check, so the comparison uses the formatted
            ' percentage text.
            Formata_Campos()
            ' A percentage above 100 resets both discount fields to zero and returns focus to the
            ' percentage field.
            If Me.txt_PrDesconto.Text > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.txt_PrDesconto.Text = 0
                Me.txt_VlDesconto.Text = 0
                Me.txt_PrDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If
            ' The discount value is derived from the total; for example, a total of 200 with 10
            ' percent gives 20.
            Me.txt_VlDesconto.Text = ed_VlTotal.Text * (Me.txt_PrDesconto.Text / 100)
            Formata_Campos()

        End If

    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus

        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)

    End Sub

    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress

        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus

        SemFocus(txt_VlDesconto, 1)

    End Sub

    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating

        If txt_VlDesconto.Text <> txt_DescCampo Then

            Formata_Campos()
            ' A discount larger than the total resets both discount fields to zero and returns
            ' focus to the value field.
            If CDbl(Me.txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.txt_VlDesconto.Text = 0
                Me.txt_PrDesconto.Text = 0
                Me.txt_VlDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If
            ' A zero total would divide by zero, so the percentage is set to zero instead.
            If CDbl(ed_VlTotal.Text) = 0 Then
                Me.txt_PrDesconto.Text = 0
            Else
                ' The percentage is derived from the value; for example, 20 off a total of 200
                ' gives 10.
                Me.txt_PrDesconto.Text = Me.txt_VlDesconto.Text / ed_VlTotal.Text * 100
            End If
            Formata_Campos()

        End If

    End Sub

    Private Sub txt_Departamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Departamento.GotFocus

        ' The department code field uses the same focus-hint helper as the other fields.
        ComFocus(txt_Departamento, "Código do Departamento.", 0)

    End Sub

End Class
