' Handles events for the service-order form's salesperson, discount, status, vehicle, document,
' freight and observation fields, and for the buttons that start other actions on the current
' order. The salesperson, status and vehicle codes are looked up the same way. Their Validating
' handler returns at once when the text equals the shared Variaveis.txt_DescCampo. Otherwise it
' queries a client-side ADODB recordset when the text is numeric, then either fills the
' description label or sets an error and cancels. The discount percentage and discount value boxes
' each recalculate the other from ed_VlTotalNF. The search buttons write Variaveis.frm_Nome before
' opening a shared search form. The actions that save first call Gravar(0) while lbl_Cod is not
' numeric, and stop if it is still not numeric afterwards.
Imports ADODB
Imports System.ComponentModel
Imports Mivorio.Empresarial.Negocios


Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A non-numeric or empty code clears lbl_Vendedor and the error without querying. A numeric
    ''' code that matches no row sets e.Cancel, so focus stays in the box until a valid code is
    ''' entered or the text is cleared.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor.Validating
        Try

            ' The early return leaves the label and the error indicator exactly as they were.
            If txt_Vendedor.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Vendedor.Text) Then

                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim Sql As String = String.Empty
                Dim Rst As New Recordset

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' zero check below depends on; a server-side forward-only cursor would report
                    ' -1.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only entities flagged X_VENDEDOR = 1 match. DS_FILIAIS_ACESSO NULL means every
                ' branch; otherwise the branch code must equal the column or be one item of its
                ' semicolon list. For example, '1;3' matches branch 3 through ';1;3;' LIKE '%;3;%'.
                Sql = "SELECT DS_ENTIDADE, PR_COMISSAO " &
                        "FROM DBO.TBL_ENTIDADES " &
                            "WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " " &
                                "AND X_VENDEDOR = 1 " &
                                "AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Variaveis.Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Variaveis.Codigo_Filial & ";%')" & Funcoes.Get_Filtro_Entidade_Filial(Me)

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty

                ' Zero rows covers both an unknown code and a code that the salesperson or branch
                ' conditions exclude. The user sees the same message in either case.
                If Rst.RecordCount = 0 Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Vendedor.Text = Rst.Fields("DS_ENTIDADE").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                End If

                ' A new recordset is created and closed on every validation; none is kept between
                ' calls.
                Rst.Close()
                Rst = Nothing

            Else
                lbl_Vendedor.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
            End If

        Catch ex As Exception
            ' The catch does not set e.Cancel, so after a query or conversion error focus can
            ' still leave the box.
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The "_Vendedor" suffix on frm_Nome separates this search from the form's other searches that
    ''' share frm_PesqEntidades or frm_PesqPadrao, such as "_Status_Situacao_OS".
    ''' </summary>
    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Vendedor.Click

        Try

            Variaveis.frm_Nome = Me.Name & "_Vendedor"

            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Procedures.Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Nota_Click(sender As Object, e As EventArgs) Handles btn_Nota.Click
        Gera_Nota_Venda()
    End Sub

    ''' <summary>
    ''' Importing runs only for a saved order, identified by a numeric lbl_Cod. frm_Chamou records
    ''' this form as the caller before the import form opens.
    ''' </summary>
    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click

        If IsNumeric(lbl_Cod.Text) Then
            Variaveis.frm_Chamou = Me.Name
            Procedures.Centra_Detalhamento(frm_Importar_Arquivos, 0)
        End If

    End Sub

    Private Sub txt_Documento_GotFocus(sender As Object, e As EventArgs) Handles txt_Documento.GotFocus
        Procedures.ComFocus(txt_Documento, "Número da Nota Fiscal de Entrada.", 1)
    End Sub

    Private Sub txt_Documento_LostFocus(sender As Object, e As EventArgs) Handles txt_Documento.LostFocus
        Procedures.SemFocus(txt_Documento, 1)
    End Sub

    ''' <summary>
    ''' Each keystroke is replaced by the character code that Funcoes.Numeros returns for it, so
    ''' filtering happens by substitution rather than by setting Handled.
    ''' </summary>
    Private Sub txt_Documento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Documento.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_PrDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.GotFocus
        Procedures.ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

    ''' <summary>
    ''' When Verifica_Itens returns True the key is discarded. NumerosD still receives the current
    ''' text of the active control, which is this box while it is being typed in.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.LostFocus
        Procedures.SemFocus(txt_PrDesconto, 1)
    End Sub

    ''' <summary>
    ''' Computes the discount value from the percentage, for example total 250 and 10 percent gives
    ''' 25. An empty payment-method code marks txt_FrPagto and returns without computing anything
    ''' and without cancelling.
    ''' </summary>
    Private Sub txt_PrDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrDesconto.Validating
        Try

            If txt_PrDesconto.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Formata_Campos runs again after each branch below, because each branch rewrites the
            ' discount boxes.
            Formata_Campos()

            If txt_FrPagto.Text = "" Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FrPagto.Text = ""
                Exit Sub
            End If

            ' CDbl on an empty or non-numeric text throws, and the catch below reports the error.
            ' Exactly 100 is accepted and gives a discount equal to the total.
            If CDbl(txt_PrDesconto.Text) > 100 Then

                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, My.Application.Info.Title)

                ' Both boxes are reset together, so the value never stays based on a rejected
                ' percentage.
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0

                txt_PrDesconto.Focus()

                Formata_Campos()
            Else

                ' For example, 12 percent of a total of 80 gives 9.6.
                txt_VlDesconto.Text = CDbl(ed_VlTotalNF.Text) * (CDbl(txt_PrDesconto.Text) / 100)

                Formata_Campos()

            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        Procedures.ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    ''' <summary>
    ''' Validar_Desconto_Cabecalho_Item is consulted only when Verifica_Itens has not already
    ''' blocked the key. It receives the item-level discount total, so typing here can be refused
    ''' because of item discounts.
    ''' </summary>
    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.Handled = Verifica_Itens()
        If Not e.Handled Then e.Handled = Funcoes.Validar_Desconto_Cabecalho_Item(Vl_Desconto_Itens)
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        Procedures.SemFocus(txt_VlDesconto, 1)
    End Sub

    ''' <summary>
    ''' Computes the percentage from the typed value, for example 50 of a total of 200 gives 25.
    ''' </summary>
    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating
        Try

            If txt_VlDesconto.Text = Variaveis.txt_DescCampo Then Exit Sub

            Formata_Campos()

            ' The text passes through a local variable and is then written back, so the box shows
            ' whatever the variable holds after Zerar_Desconto_Cabecalho_Item returns.
            With txt_VlDesconto
                Dim txt As String = .Text
                Funcoes.Zerar_Desconto_Cabecalho_Item(txt, Vl_Desconto_Itens, lbl_Cod.Text, 4)
                .Text = txt
            End With

            ' A value greater than the total resets both boxes to 0. A value equal to the total is
            ' accepted and gives 100 percent.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotalNF.Text) Then

                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, My.Application.Info.Title)

                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0

                txt_VlDesconto.Focus()

                Formata_Campos()
            Else
                txt_PrDesconto.Text = (CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotalNF.Text)) * 100
                ' Storing the new percentage in txt_DescCampo makes txt_PrDesconto's own
                ' Validating return early for this same text. That handler therefore does not
                ' recompute txt_VlDesconto from the percentage and overwrite the value just typed.
                Variaveis.txt_DescCampo = txt_PrDesconto.Text
                Formata_Campos()
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Status_Situacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Status_Situacao.GotFocus
        Procedures.ComFocus(txt_Status_Situacao, "Código da Situação.", 1)
    End Sub

    Private Sub txt_Status_Situacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Status_Situacao.LostFocus
        Procedures.SemFocus(txt_Status_Situacao, 1)
    End Sub

    Private Sub txt_Status_Situacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Status_Situacao.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Pressing the configured search key does the same as clicking the search button.
    ''' </summary>
    Private Sub txt_Status_Situacao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Status_Situacao.KeyDown
        Try

            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Status_Situacao_Click(sender, e)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The lookup is limited to the situations that
    ''' Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico allows. A code outside that filter is
    ''' rejected with the same "no record" error as an unknown code.
    ''' </summary>
    Private Sub txt_Status_Situacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Status_Situacao.Validating
        Try

            If txt_Status_Situacao.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Status_Situacao.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Situação."
                Application.DoEvents()

                Dim Sql As String = Funcoes.Carregar_Filtro_Situacoes_Permitidas_Ordem_Servico

                ' The filter names the column CD_STATUS_SITUACAO, which is renamed to this table's
                ' CD_STATUS. For example, "CD_STATUS_SITUACAO IN (1,2)" becomes " AND CD_STATUS IN
                ' (1,2)". A blank filter adds nothing.
                If Trim(Sql) <> "" Then Sql = " AND " & Replace(Sql, "CD_STATUS_SITUACAO", "CD_STATUS")

                Dim Rst As New Recordset

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The filter prepared above is appended after the code comparison.
                Sql = "SELECT DS_STATUS FROM DBO.TBL_STATUS_ORDEM_SERVICO WHERE CD_STATUS = " & txt_Status_Situacao.Text & Sql

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Status_Situacao.Text = Rst.Fields("DS_STATUS").Value
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")
                End If

                Rst.Close()
                Rst = Nothing

            Else
                lbl_Status_Situacao.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Status_Situacao_Click(sender As Object, e As EventArgs) Handles btn_Status_Situacao.Click
        Try
            Variaveis.frm_Nome = Me.Name & "_Status_Situacao_OS"
            Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Status_Situacao")

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Observacoes_Internas_GotFocus(sender As Object, e As EventArgs) Handles txt_Observacoes_Internas.GotFocus
        Procedures.ComFocus(txt_Observacoes_Internas, "Observações Internas.", 0)
    End Sub

    Private Sub txt_Observacoes_Internas_LostFocus(sender As Object, e As EventArgs) Handles txt_Observacoes_Internas.LostFocus
        Procedures.SemFocus(txt_Observacoes_Internas, 1)
    End Sub

    Private Sub txt_Observacoes_Transporte_GotFocus(sender As Object, e As EventArgs) Handles txt_Observacoes_Transporte.GotFocus
        Procedures.ComFocus(txt_Observacoes_Transporte, "Observações do Transporte.", 0)
    End Sub

    Private Sub txt_Observacoes_Transporte_LostFocus(sender As Object, e As EventArgs) Handles txt_Observacoes_Transporte.LostFocus
        Procedures.SemFocus(txt_Observacoes_Transporte, 1)
    End Sub

    ''' <summary>
    ''' Enter in the transport notes ends data entry; Ctrl with any key other than Ctrl+Shift
    ''' combinations is ignored here. A new order is saved first. For an existing order, a save is
    ''' offered only with X_ALTERAR permission while btn_Editar is disabled, and No is the default
    ''' answer.
    ''' </summary>
    Private Sub txt_Observacoes_Transporte_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Observacoes_Transporte.KeyDown

        Try
            If e.Modifiers = Keys.Control Then Exit Sub

            If e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops Enter from also inserting a line break in the box.
                e.SuppressKeyPress = True

                If Not IsNumeric(lbl_Cod.Text) Then
                    Gravar(0)
                    If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
                Else
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                        If Not btn_Editar.Enabled Then
                            If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                        End If
                    End If
                End If

                ' The services prompt appears only while btn_Salvar is disabled. The handler
                ' passes its own KeyEventArgs to the click handler as plain EventArgs.
                If Not btn_Salvar.Enabled Then
                    If MsgBox("Deseja Informar os Serviços?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then btn_Detalhamento_Itens_Click(Me, e)
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The DAV quotation is generated only when neither the non-fiscal check nor the fiscal check
    ''' reports the document as already printed. The fiscal check runs only if the non-fiscal one
    ''' returned False.
    ''' </summary>
    Private Sub btn_Orcamento_Click(sender As Object, e As EventArgs) Handles btn_Orcamento.Click
        If Not Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
            If Not Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                Gera_Orcamento_Dav()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The labels report is requested through Relatorio with option 1.
    ''' </summary>
    Private Sub btn_ImprimirEtiquetas_Click(sender As Object, e As EventArgs) Handles btn_ImprimirEtiquetas.Click
        Relatorio(1)
    End Sub

    ''' <summary>
    ''' Uses the same two printed-document checks, in the same order, as the quotation button before
    ''' generating the order.
    ''' </summary>
    Private Sub btn_Gerar_Pedido_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Pedido.Click
        If Not Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
            If Not Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                Gera_Pedido()
            End If
        End If
    End Sub

    Private Sub btn_Copiar_Click(sender As Object, e As EventArgs) Handles btn_Copiar.Click
        Copiar_Registro()
    End Sub

    Private Sub btn_GerarOrdemDeProducao_Click(sender As Object, e As EventArgs) Handles btn_GerarOrdemDeProducao.Click
        Gera_Ordem_Producao()
    End Sub

    Private Sub txt_Veiculo_GotFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.GotFocus
        Procedures.ComFocus(txt_Veiculo, "Código do Veículo.", 0)
    End Sub

    Private Sub txt_Veiculo_LostFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.LostFocus
        Procedures.SemFocus(txt_Veiculo, 1)
    End Sub

    Private Sub txt_Veiculo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Veiculo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The configured search key opens the vehicle search, the same as the button.
    ''' </summary>
    Private Sub txt_Veiculo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Veiculo.KeyDown
        Try

            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Veiculo_Click(sender, e)

        Catch ex As Exception

            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A found vehicle fills the description, mileage, serial, plate, RENAVAM and both year boxes.
    ''' Unlike the salesperson lookup, this query has no branch filter.
    ''' </summary>
    Private Sub txt_Veiculo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Veiculo.Validating
        Try

            If txt_Veiculo.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Veiculo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Veículo."
                Application.DoEvents()

                Dim Sql As String = String.Empty
                Dim Rst As New Recordset

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Sql = "SELECT DS_VEICULO, NR_QUILOMETRAGEM, NR_SERIE, NR_PLACA, NR_RENAVAM, NR_ANO_FABRICACAO, NR_ANO_MODELO FROM DBO.TBL_ENTIDADES_VEICULOS WHERE CD_VEICULO = " & txt_Veiculo.Text

                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty

                ' An unknown code sets e.Cancel but leaves the vehicle data boxes from an earlier
                ' lookup unchanged.
                If Rst.RecordCount = 0 Then
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Veiculo.Text = Rst.Fields("DS_VEICULO").Value
                    ' A NULL column clears the field. The else branch below clears only the
                    ' description.
                    If Not IsDBNull(Rst.Fields("NR_QUILOMETRAGEM").Value) Then txt_Quilometragem.Text = Rst.Fields("NR_QUILOMETRAGEM").Value Else txt_Quilometragem.Text = ""
                    If Not IsDBNull(Rst.Fields("NR_SERIE").Value) Then txt_NrSerie.Text = Rst.Fields("NR_SERIE").Value Else txt_NrSerie.Text = ""
                    If Not IsDBNull(Rst.Fields("NR_PLACA").Value) Then txt_NrPlaca.Text = Rst.Fields("NR_PLACA").Value Else txt_NrPlaca.Text = ""
                    If Not IsDBNull(Rst.Fields("NR_RENAVAM").Value) Then txt_NrRenavam.Text = Rst.Fields("NR_RENAVAM").Value Else txt_NrRenavam.Text = ""
                    If Not IsDBNull(Rst.Fields("NR_ANO_FABRICACAO").Value) Then txt_Ano_Fabricacao.Text = Rst.Fields("NR_ANO_FABRICACAO").Value Else txt_Ano_Fabricacao.Text = ""
                    If Not IsDBNull(Rst.Fields("NR_ANO_MODELO").Value) Then txt_Ano_Modelo.Text = Rst.Fields("NR_ANO_MODELO").Value Else txt_Ano_Modelo.Text = ""
                    Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
                End If

                Rst.Close()
                Rst = Nothing

            Else
                lbl_Veiculo.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome is set to the bare form name here, with no suffix, unlike the salesperson and
    ''' status searches.
    ''' </summary>
    Private Sub btn_Veiculo_Click(sender As Object, e As EventArgs) Handles btn_Veiculo.Click
        Try

            Variaveis.frm_Nome = Me.Name

            Procedures.Centra_Pesquisa(frm_PesqTransportador_Veiculos, "frm_Transportador_Veiculos")

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling works by sending the key configured in Cd_Cancelar through SendKeys. The
    ''' brace-wrapped name from Busca_Descricao_Tecla follows the SendKeys key syntax, so the form's
    ''' own key handling for that key performs the cancel.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Cancelar) & "}")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A blocked record stops the action before anything is saved. The save steps match the Enter
    ''' handler in the transport notes, except that this prompt leaves Yes as the default button.
    ''' </summary>
    Private Sub btn_Detalhamento_Equipamentos_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Equipamentos.Click

        Try
            If Procedures.Set_Registro_Bloqueado(True, 1, TbOrdem_Servico, Me) Then Exit Sub

            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)
                    End If
                End If
            End If

            ' Centra_Detalhamento opens the equipment detail with option 1. Afterwards,
            ' Codigo_Pesquisado is set to this order's code and Localizar is called.
            Procedures.Centra_Detalhamento(frm_Ordem_Servico_Equipamentos, 1)

            Variaveis.Codigo_Pesquisado = lbl_Cod.Text

            Localizar()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_VlFrete_NF_GotFocus(sender As Object, e As EventArgs) Handles txt_VlFrete_NF.GotFocus
        Procedures.ComFocus(txt_VlFrete_NF, "Valor do Frete da Nota Fiscal.", 0)
    End Sub

    ''' <summary>
    ''' Freight typing is blocked by Verifica_Itens in the same way as the discount boxes, and the
    ''' key is then filtered through NumerosD against the current text.
    ''' </summary>
    Private Sub txt_VlFrete_NF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlFrete_NF.KeyPress
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

End Class
