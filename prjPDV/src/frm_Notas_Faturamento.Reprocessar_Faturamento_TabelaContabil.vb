' Extends the invoice form with routines that re-fetch and store a sale invoice's NF-e access key,
' build a new access key from the loaded record, append rule text to the observations, check each
' invoice item against the chosen carteira and payment method, and look up an accounting table
' code. Several routines require lbl_Cod to hold a numeric CD_LANCAMENTO, which keys the loaded
' row in TBL_NOTAS_FATURAMENTO and its items table. Both direct UPDATEs to that row are followed
' by Procedures.GravarMD5 with the same CD_LANCAMENTO filter. Routines wrapped in Try pass
' exceptions to Procedures.Trata_Erros with the method name instead of rethrowing them.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    'MP-826 - 05/10/2018
#Region "Reprocesso da Nota de Faturamento - Código e Tipo da Nota de Saída"
    Private Sub btn_Reprocessar_Faturamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reprocessar_Faturamento.Click
        'Trazer Nota Inclusive que não foram transmitidas
        Try
            ' A non-numeric code means no invoice is loaded, so the handler returns before asking
            ' for confirmation or touching any state.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If
            If MsgBox("Confirma Re-Faturar o Documento?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' The editing buttons stay disabled while the reprocess runs, so no other action
                ' can start on the same record; both the normal path and the Catch block turn them
                ' back on.
                btn_Novo.Enabled = False
                btn_Salvar.Enabled = False
                btn_Editar.Enabled = False
                btn_Pesquisar.Enabled = False
                btn_Excluir.Enabled = False
                Call Documento_NotaFiscal(True, False, True)

                Dim X_Chave As String = String.Empty
                Dim X_Chave_Cfop As String = String.Empty
                ' X_Chave and X_Chave_Cfop start empty and are read back after this call; only
                ' X_Chave is used below, and a blank result skips the whole save-and-reload block.
                Procedures.Retorna_Chave_Lancamento_Serie_Reprocessar("NFV", lbl_Cod.Text, X_Chave, X_Chave_Cfop, CStr(Variaveis.Codigo_Empresa), CStr(Variaveis.Codigo_Filial))
                If Trim(X_Chave) <> "" Then
                    ' The key is written straight to the invoice row, so the MD5 call that follows
                    ' has to come next to match the row's new contents.
                    ConexaoBd.CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO SET NR_CHAVE_NFE = '" & X_Chave & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)
                    'MD5
                    Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO")

                    ' Localizar reloads the record by Codigo_Pesquisado, so the form shows the row
                    ' as just updated before the receipt query runs.
                    Variaveis.Codigo_Pesquisado = CLng(lbl_Cod.Text)
                    Call Localizar()

                    ' The receipt query is run through its click handler with a new EventArgs, so
                    ' it follows the same path as a manual click.
                    Call btn_Consulta_ReciboNFE_Click(Me, New System.EventArgs)

                    'Retorno do processamento da Nota Fiscal
                    Procedures.Atualiza_Chave_Lancamento_Serie(txt_SerieNF.Text, ed_Documento.Text, X_Chave, Mid(ed_Status_NFE.Text, 1, 3), Codigo_Empresa, ed_Filial.Text)
                    ' Only the first three characters of the NF-e status text are passed to both
                    ' series updates, after the reload and receipt query have refreshed the form
                    ' fields they read.
                    Procedures.Atualiza_Status_Lancamento_Serie(txt_SerieNF.Text, ed_Documento.Text, Mid(ed_Status_NFE.Text, 1, 3), Codigo_Empresa, ed_Filial.Text)

                    frm_Principal.st_Status.Text = "Pronto."
                    System.Windows.Forms.Application.DoEvents()
                End If

                ' Reached whether or not a key was found, so a blank key still leaves the buttons
                ' enabled and the cursor reset.
                btn_Novo.Enabled = True
                btn_Salvar.Enabled = True
                btn_Editar.Enabled = True
                btn_Pesquisar.Enabled = True
                btn_Excluir.Enabled = True

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            End If
        Catch ex As Exception
            btn_Novo.Enabled = True
            btn_Salvar.Enabled = True
            btn_Editar.Enabled = True
            btn_Pesquisar.Enabled = True
            btn_Excluir.Enabled = True
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "Testando a Extração da Chave de Acesso da NF-e"
    Private Sub btn_DocumentosDeArrecadacaoReferenciados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DocumentosDeArrecadacaoReferenciados.Click

    End Sub
#End Region

    ''' <summary>
    ''' Builds the access key from the record located by txt_Codigo and stores it through
    ''' Grava_Chave_Acesso_NF under the "NFV" type for lbl_Cod.
    ''' </summary>
    Public Sub Obter_ChaveAcesso_NFE()
        Try
            Variaveis.Codigo_Pesquisado = txt_Codigo.Text
            ' Localizar has to run first because the CNPJ and series below are read from
            ' TbNotaFaturamento, which it is relied on to position.
            Call Localizar()

            Dim X_NFe As New nfe

            Dim X_Hora_Servidor = Funcoes.Busca_DataHora_Servidor(1)

            'MP-826 - 05/10/2018
            If X_Digitacao_Retroativa = True Then
                ' For retroactive entry the emission date typed on the form replaces the server
                ' time, so the year and month in the key come from the document date.
                X_Hora_Servidor = txt_DtEmissao.Text
            End If

            Dim X_CNPJ As Object = TbNotaFaturamento.Fields("NR_CPFCNPJ_FILIAL").Value
            ' Dots, slash and hyphen are removed in turn, e.g. "11.222.333/0001-44" becomes
            ' "11222333000144".
            X_CNPJ = Replace(Replace(Replace(X_CNPJ, ".", ""), "/", ""), "-", "")

            Dim X_vCodigo_Numero_UF As String = X_NFe.UF_N(frm_Principal.st_UF.Text)
            ' Mid from position 3 for 2 characters keeps the last two digits of the four-digit
            ' year.
            Dim X_Ano As String = Mid(Year(X_Hora_Servidor), 3, 2)
            ' Month returns an integer that is turned into text as is, e.g. 3 becomes "3".
            Dim X_Mes As String = Month(X_Hora_Servidor)
            Dim X_CNPJ_CPF As String = X_CNPJ
            Dim X_Modelo As String = "55"
            ' The series is padded to three digits, e.g. 1 becomes "001" and 12 becomes "012".
            Dim X_Serie As String = Format(CDbl(TbNotaFaturamento.Fields("NR_SERIE_DANFE").Value), "000")
            Dim X_Num_Nota As String = ed_Documento.Text
            Dim X_Tipo_NFe = txt_Tipo_NFe.Text

            Dim ChaveAcesso As String
            Dim X_DV_VN_Numero_DANFE_NF As String = ""
            Dim X_VN_Codigo_Numera_DANFE_NF As String = ""
            'MP-873 - 05/10/2018
            ChaveAcesso = X_NFe.ChaveAcesso_NFE_3_10(X_vCodigo_Numero_UF, X_Ano, X_Mes, X_CNPJ_CPF, X_Modelo, X_Serie, X_Num_Nota, X_Tipo_NFe, X_DV_VN_Numero_DANFE_NF, X_VN_Codigo_Numera_DANFE_NF, Funcoes.ToLong(txt_Codigo.Text, 0))
            'Registro da Chave de Acesso da Nota Fiscal
            Procedures.Grava_Chave_Acesso_NF("NFV", ChaveAcesso, lbl_Cod.Text)

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#Region "Mensagens de alertas na impressão da Nota Fiscal"
    ''' <summary>
    ''' Adds the rule text from Get_Regra_OBS_NF to the observations, saves it to DS_OBS and then
    ''' runs Observacao_Simples_Nacional(False).
    ''' </summary>
    Public Sub Gerar_Mensagem_Regra()
        Try
            'ATUALIZE O CAMPO DS_OBS APÓS A MENSAGEM GERADA PELA REGRA
            'DOC: RPJ-DHF-PLF-002
            'Se o campo "Regra OBS" estiver preenchido, grave o campo com as informações:
            'Cód. da Regra: Grava o código da Regra
            'Dt Validade Regra: Grave a data de validade da regra.
            'Premissas de validação:
            If IsNumeric(lbl_Cod.Text) = False Then
                'FORMULÁRIO NÃO CARREGADO...
                Exit Sub
            End If

            ' Existing observations get the rule text appended after a space; an empty or blank
            ' field is filled from the call that passes the current text.
            If Trim(txt_OBS.Text) <> "" Then
                'adicionar
                txt_OBS.Text = txt_OBS.Text & " " & Funcoes.Get_Regra_OBS_NF(lbl_Cod.Text, "", 1)
            Else
                'substituir
                txt_OBS.Text = Funcoes.Get_Regra_OBS_NF(lbl_Cod.Text, txt_OBS.Text, 1)
            End If

            'GRAVAR
            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(txt_OBS.Text, "'", "''") & "' WHERE CD_LANCAMENTO = " & lbl_Cod.Text)
            'MD5
            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO")
            Observacao_Simples_Nacional(False)
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "Verificar carteiras e forma de pagamento dos itens da nota de faturamento"
    ''' <summary>
    ''' Returns True when at least one item fails the carteira check, so True means a problem was
    ''' found; the early exit and a caught exception both return the Boolean default, False.
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Carteira() As Boolean
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                'FORMULÁRIO NÃO CARREGADO...
                Exit Function
            End If

            Dim X_Erro As Boolean = False
            Dim X_Hora_Servidor = Funcoes.Busca_DataHora_Servidor(1)
            Dim X_Erro_Carteira As String = "Carteira não autorizada para materiais na lista." & vbNewLine

            Dim Tb_Tabela As New ADODB.Recordset
            Dim SQL As String = ""
            Application.DoEvents()
            With Tb_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only the item code, material code and description are read, since they are all
                ' the check and the message use.
                SQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL  FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Tabela, SQL)

                SQL = String.Empty
                If .RecordCount > 0 Then
                    Cursor.Current = Cursors.WaitCursor
                    Do While Not .EOF
                        'Material: Defina a verificar se o item possui permissão de uso utilizada na Saída.
                        If Funcoes.X_Carteira_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, txt_Carteira.Text) = False Then
                            ' Each failing item adds one line under the header, so two failures
                            ' give the header plus two item lines in one message box.
                            X_Erro_Carteira += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value & " Material: " & .Fields("DS_MATERIAL").Value & vbNewLine
                            X_Erro = True
                        End If
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With
            Tb_Tabela = Nothing

            If X_Erro = True Then
                MsgBox(X_Erro_Carteira, MsgBoxStyle.Information, My.Application.Info.Title)
                ' Besides the message box, the carteira field is marked through the main form's
                ' ErrorProvider so the user can see which field to change.
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Carteira não autorizada para materiais na lista.")
            End If

            Return X_Erro
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' Same pass over the items as the carteira check, but against the payment method in
    ''' txt_FrPagto; True again means at least one item failed.
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Fr_Pgto() As Boolean
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                'FORMULÁRIO NÃO CARREGADO...
                Exit Function
            End If

            Dim X_Erro As Boolean = False
            Dim X_Hora_Servidor = Funcoes.Busca_DataHora_Servidor(1)
            Dim X_Erro_Forma_Pagamento As String = "Forma de Pagamento não autorizada para materiais na lista." & vbNewLine

            Dim Tb_Tabela As New ADODB.Recordset
            Dim SQL As String = ""
            Application.DoEvents()
            With Tb_Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL  FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Tabela, SQL)

                SQL = String.Empty
                If .RecordCount > 0 Then
                    Cursor.Current = Cursors.WaitCursor
                    Do While Not .EOF
                        'Material: Defina a verificar se o item possui permissão de uso utilizada na Saída.
                        If Funcoes.X_Forma_Pagamento_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, txt_FrPagto.Text) = False Then
                            X_Erro_Forma_Pagamento += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value & " Material: " & .Fields("DS_MATERIAL").Value & vbNewLine
                            X_Erro = True
                        End If
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With
            Tb_Tabela = Nothing

            If X_Erro = True Then
                MsgBox(X_Erro_Forma_Pagamento, MsgBoxStyle.Information, My.Application.Info.Title)
                ' The payment field is marked in the same way as the carteira field, with its own
                ' message.
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Forma de Pagamento não autorizada para materiais na lista.")
            End If

            Return X_Erro
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Function
#End Region

    Private Sub btn_TabelaContabil_Click(sender As System.Object, e As System.EventArgs) Handles btn_TabelaContabil.Click
        Try
            'Abre tela de pesquisa...
            Variaveis.frm_Nome = Me.Name & "_Tabela_Contabil"
            Procedures.Centra_Pesquisa(frm_PesqTabela_Contabil, "frm_Notas_Faturamento")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_TabelaContabil_GotFocus(sender As Object, e As System.EventArgs) Handles txt_TabelaContabil.GotFocus
        Procedures.ComFocus(txt_TabelaContabil, "Tabela Contábil.")
    End Sub

    Private Sub txt_TabelaContabil_LostFocus(sender As Object, e As System.EventArgs) Handles txt_TabelaContabil.LostFocus
        Procedures.SemFocus(txt_TabelaContabil)
    End Sub

    Private Sub txt_TabelaContabil_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_TabelaContabil.KeyPress
        ' Each typed key is replaced by the character whose code Funcoes.Numeros returns for it,
        ' which is how this field filters its input.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_TabelaContabil_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_TabelaContabil.KeyDown
        Try
            ' The key configured in Cd_Campo_Pesq opens the same search screen as the button next
            ' to the field.
            If e.KeyCode = CInt(Variaveis.Cd_Campo_Pesq) Then
                btn_TabelaContabil_Click(sender, e)
            End If
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_TabelaContabil_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_TabelaContabil.Validating
        Try
            ' Text equal to Variaveis.txt_DescCampo skips validation entirely, leaving label and
            ' error marker as they are.
            If txt_TabelaContabil.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_TabelaContabil.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela Contábil."
                System.Windows.Forms.Application.DoEvents()

                Dim Tb_Tabela_Contabil As New ADODB.Recordset
                Dim SQL As String
                With Tb_Tabela_Contabil
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' Only tables whose NR_METODO_USO_MULTIPLA_CONTABILIZACAO is 0 or 1 count as
                    ' found, so a code that exists with another value is rejected too.
                    SQL = "SELECT DS_TABELA_CONTABIL FROM DBO.TBL_CONTABIL_TABELA_CONTABIL WHERE CD_TABELA_CONTABIL = " & txt_TabelaContabil.Text & " AND (NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 0 OR NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 1) "

                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Tabela_Contabil, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "Nenhum Registro com este Código.")
                        ' Setting Cancel keeps focus on the field until a code that passes the
                        ' lookup is entered or the field is made non-numeric.
                        e.Cancel = True
                    Else
                        lbl_TabelaContabil.Text = .Fields("DS_TABELA_CONTABIL").Value
                        Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "")
                    End If
                    .Close()
                End With
                Tb_Tabela_Contabil = Nothing

            Else
                ' Non-numeric text, empty included, clears the description and the error marker
                ' without cancelling, so the field can be left blank.
                lbl_TabelaContabil.Text = ""
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "")
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


End Class
