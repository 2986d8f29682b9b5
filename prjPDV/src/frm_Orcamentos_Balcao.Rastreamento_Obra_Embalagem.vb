' Handles the tracking, lookup and entry events of the counter quote form, keyed on the quote code
' in lbl_Cod. The tracking button runs one query after another against the invoice,
' transfer-request, fiscal-receipt, order and event tables. It gathers whatever it finds into
' separate strings and shows them together in a single message box. The work-site and packaging
' text boxes share a pattern: focus hints through ComFocus and SemFocus, per-key filtering through
' Numeros, and a search key (Cd_Campo_Pesq) that sets frm_Nome before opening a search screen.
' Pressing Enter on the packaging type saves the item only after the quote passes the
' fiscal-receipt and printed-document checks.
Imports nMivorio.Tools.Dados
Imports System.Data.OleDb

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub btn_Rastreamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Rastreamento.Click
        Try
            ' The code is concatenated straight into every query below, so a non-numeric or empty
            ' label ends the handler before any query runs.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Dim Solicitacao_Transferencia, Outras_Notas, Pedido As String
            Dim Nota_Fiscal, Cupom_Fiscal As String
            Solicitacao_Transferencia = ""
            Outras_Notas = ""
            Nota_Fiscal = ""
            Cupom_Fiscal = ""
            Pedido = ""

            ' DoEvents lets the status bar repaint before the blocking query; the same pairing
            ' precedes each later lookup.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Nota Faturamento." : Application.DoEvents()

            Dim rst As New ADODB.Recordset, SQL As String
            SQL = ""
            rst.ActiveConnection = CnBanco
            rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Padding CD_ORCAMENTOS_IMPORTADOS with spaces gives a code at either end a non-digit
            ' on both sides. For code 15, " 15,150 " matches at " 15," but a list holding only 150
            ' or 115 does not.
            SQL = "SELECT CD_LANCAMENTO, NR_DOCUMENTO, CD_ORCAMENTO " & _
                    "FROM DBO.TBL_NOTAS_FATURAMENTO " & _
                   "WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") OR ((' ' + CD_ORCAMENTOS_IMPORTADOS + ' ') LIKE '%[^0-9]" & lbl_Cod.Text & "[^0-9]%')"

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, SQL) : SQL = String.Empty
            If rst.RecordCount > 0 Then
                Do While Not rst.EOF
                    ' The first numeric document starts the text. Every later row is appended, so
                    ' several invoices for one quote produce one line each.
                    If IsNumeric(rst("NR_DOCUMENTO").Value) And String.IsNullOrEmpty(Nota_Fiscal) Then
                        Nota_Fiscal = "Nota Fiscal de Venda Nr.: " & rst("NR_DOCUMENTO").Value & vbTab
                    Else
                        Nota_Fiscal = Nota_Fiscal & "Nota Fiscal de Venda Nr.: " & rst("NR_DOCUMENTO").Value & vbTab
                    End If
                    If Trim(Nota_Fiscal) <> "" Then
                        ' The launch number goes on the same line as its document and the newline
                        ' closes the entry; document 1234 with launch 88 becomes "Nota Fiscal de
                        ' Venda Nr.: 1234", a tab, then "  Lançamento Nr.: 88".
                        If IsNumeric(rst("CD_LANCAMENTO").Value) Then Nota_Fiscal = Nota_Fiscal & "  Lançamento Nr.: " & rst("CD_LANCAMENTO").Value & vbNewLine
                    Else
                        If IsNumeric(rst("CD_LANCAMENTO").Value) Then Nota_Fiscal = "Lançamento Nr.: " & rst("CD_LANCAMENTO").Value & vbNewLine
                    End If
                    rst.MoveNext()
                Loop
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Solicitação." : Application.DoEvents()
            ' Only a numeric result leads to the transfer-note query. Any non-blank value is still
            ' listed in the summary as the transfer request.
            Solicitacao_Transferencia = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_SOLICITACAO", "TBL_COMPRAS_SOLICITACAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
            If IsNumeric(Solicitacao_Transferencia) Then
                'Encontrada Solicitação de Transferência
                frm_Principal.st_Status.Text = "Aguarde... Buscando NF de Transferência." : Application.DoEvents()
                ' The one recordset is reused for every query, so it must be closed (State 1 is
                ' adStateOpen in ADO) before Abrir_RecordSet opens it again.
                If rst.State = 1 Then rst.Close()
                SQL = "SELECT CD_NOTA, NR_DOCUMENTO " & _
                        "FROM DBO.TBL_NOTAS_EMITIDAS " & _
                       "WHERE CD_SOLICITACAO = " & Solicitacao_Transferencia

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, SQL) : SQL = String.Empty
                If rst.RecordCount > 0 Then
                    ' Only the current first row is read, so a request with several issued notes
                    ' shows just one of them.
                    If IsNumeric(rst("NR_DOCUMENTO").Value) Then Outras_Notas = "Outras Notas Nr.: " & rst("NR_DOCUMENTO").Value
                    If Trim(Outras_Notas) <> "" Then
                        If IsNumeric(rst("CD_NOTA").Value) Then Outras_Notas = Outras_Notas & "   Lançamento Nr.: " & rst("CD_NOTA").Value
                    Else
                        If IsNumeric(rst("CD_NOTA").Value) Then Outras_Notas = "Outras Notas Lançamento Nr.: " & rst("CD_NOTA").Value
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Fiscal." : Application.DoEvents()
            ' Cupom_Fiscal first holds the PDV key linked to this quote as DAV. It is replaced by
            ' formatted receipt text only when the joined row has a numeric receipt number;
            ' otherwise the raw key is what the summary shows.
            Cupom_Fiscal = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
            If IsNumeric(Cupom_Fiscal) Then
                'Ecf
                frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Fiscal." : Application.DoEvents()
                If rst.State = 1 Then rst.Close()
                ' The inner join returns nothing for a PDV row whose payment form has no match,
                ' which leaves the raw key in place.
                SQL = "SELECT dbo.TBL_PDV.NR_SERIE, dbo.TBL_PDV.NR_CUPOM_FISCAL, dbo.TBL_PDV.CD_FORMA_PAGAMENTO, " & _
                             "dbo.TBL_FINANCEIRO_FORMAS_PAGAMENTO.DS_FORMA_PAGAMENTO " & _
                        "FROM  dbo.TBL_PDV INNER JOIN " & _
                             "dbo.TBL_FINANCEIRO_FORMAS_PAGAMENTO ON dbo.TBL_PDV.CD_FORMA_PAGAMENTO = dbo.TBL_FINANCEIRO_FORMAS_PAGAMENTO.CD_FORMA_PAGAMENTO " & _
                      "WHERE (dbo.TBL_PDV.CD_PDV = " & Cupom_Fiscal & ")"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, SQL) : SQL = String.Empty
                If rst.RecordCount > 0 Then
                    If IsNumeric(rst("NR_CUPOM_FISCAL").Value) Then
                        Cupom_Fiscal = "Cupom Fiscal Nr.: " & rst("NR_CUPOM_FISCAL").Value & "  ECF: " & rst("NR_SERIE").Value & vbNewLine & _
                                       "Fr. Pagto.: " & rst("CD_FORMA_PAGAMENTO").Value & " - " & rst("DS_FORMA_PAGAMENTO").Value
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Pedido." : Application.DoEvents()
            If rst.State = 1 Then rst.Close()
            ' Only the first order row for the quote is used.
            SQL = "SELECT CD_PEDIDO " & _
                    "FROM DBO.TBL_PEDIDOS " & _
                   "WHERE CD_ORCAMENTO = " & lbl_Cod.Text

            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, SQL) : SQL = String.Empty
            If rst.RecordCount > 0 Then
                If IsNumeric(rst("CD_PEDIDO").Value) Then Pedido = "Lançamento em Pedidos Nr.: " & rst("CD_PEDIDO").Value
            End If

            ' The recordset is closed and released here because the remaining lookups go through
            ' Busca_Campo_Tabela.
            If rst.State = 1 Then rst.Close()
            rst = Nothing

            Dim Txt As String, Documento As String
            Documento = ""
            Documento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_EVENTO", "TBL_ENTIDADES_EVENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
            If Trim(Documento) <> "" Then
                Documento = "Evento Nr.: " & Documento
            End If

            Txt = ""
            ' The heading is added only when at least one lookup produced text, and a non-blank
            ' Txt then decides between the summary and the not-found message.
            If Trim(Nota_Fiscal) <> "" Or Trim(Solicitacao_Transferencia) <> "" Or Trim(Outras_Notas) <> "" Or Trim(Cupom_Fiscal) <> "" Or Trim(Pedido) <> "" Or Trim(Documento) <> "" Then
                Txt = "Detalhes do Rastreamento." & vbNewLine & vbNewLine
            End If

            If Trim(Txt) <> "" Then
                ' Each section starts on its own line in a fixed order: invoices, other notes,
                ' transfer request, fiscal receipt, order, event.
                If Trim(Nota_Fiscal) <> "" Then Txt = Txt & vbNewLine & Nota_Fiscal
                If Trim(Outras_Notas) <> "" Then Txt = Txt & vbNewLine & Outras_Notas
                If Trim(Solicitacao_Transferencia) <> "" Then Txt = Txt & vbNewLine & "Lançamento em Solicitação de Transferência Nr.: " & Solicitacao_Transferencia
                If Trim(Cupom_Fiscal) <> "" Then Txt = Txt & vbNewLine & Cupom_Fiscal
                If Trim(Pedido) <> "" Then Txt = Txt & vbNewLine & Pedido
                If Trim(Documento) <> "" Then Txt = Txt & vbNewLine & Documento

                MsgBox(Txt, MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                MsgBox("NENHUM REGISTRO LOCALIZADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Consulta_Estoque_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Consulta_Estoque.Click
        Try
            ' The _Estoque suffix separates this search call from the _Obras and plain form-name
            ' values this form also stores in frm_Nome.
            frm_Nome = Me.Name & "_Estoque"
            ' X_Gravar_Item_Orcamento_Pesquisa chooses between the plain materials search and the
            ' one that records items, both opened under the same "frm_Materiais" key.
            If Not X_Gravar_Item_Orcamento_Pesquisa Then
                Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            Else
                Centra_Pesquisa(frm_PesqMateriais_Gravar_Itens, "frm_Materiais")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Atualizar_Observacoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Atualizar_Observacoes.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' On a numeric quote code the handler's only action is to set frm_Nome.
            frm_Nome = Me.Name
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Atualizar_Observacoes_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Atualizar_Observacoes_Item.Click
        Try
            If Not IsNumeric(lbl_ID.Text) Then Exit Sub

            ' Same as the header version, but it is guarded by the item ID in lbl_ID and uses the
            ' _Item suffix.
            frm_Nome = Me.Name & "_Item"
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Obra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.GotFocus
        Call ComFocus(txt_Obra, "Código do Obra.", 1)
    End Sub

    Private Sub txt_Obra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.LostFocus
        Call SemFocus(txt_Obra, 1)
    End Sub

    Private Sub txt_Obra_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Obra.KeyPress
        ' Each typed character goes through Numeros as its character code, and whatever comes back
        ' replaces the key.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Obra_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Obra.KeyDown
        Try
            ' The search key behaves exactly like clicking the work-site search button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Obra_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Obra_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Obra.Validating
        Try
            ' When the box holds the same text as txt_DescCampo, validation is skipped and the
            ' label and error marker stay as they are.
            If txt_Obra.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Obra.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Obra." : Application.DoEvents()

                Dim Txt As String

                Dim rst As New ADODB.Recordset
                rst.ActiveConnection = CnBanco
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Txt = "SELECT DS_OBRA " & _
                        "FROM DBO.TBL_OBRAS " & _
                       "WHERE CD_OBRA = " & txt_Obra.Text

                ' The open is retried for as long as Get_DeadLock returns True. If it gives up,
                ' the recordset stays unopened and the lines below raise into the outer Catch.
                Do
                    Try
                        rst.Open(Txt, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch exAbrir As Exception
                        If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, exAbrir.Message & vbNewLine & "Comando: " & Txt) Then Exit Do
                    End Try
                Loop
                Txt = String.Empty

                ' With no matching work site, e.Cancel keeps focus in the box and the error
                ' provider flags it. A match fills lbl_Obra and clears the flag.
                If rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Obra.Text = rst.Fields("DS_OBRA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
                End If
                rst.Close()
                rst = Nothing
            Else
                ' Empty or non-numeric input is not an error: the description is cleared along
                ' with any flag.
                lbl_Obra.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Obra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Obra.Click
        Try
            frm_Nome = Me.Name & "_Obras"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Obras")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Romaneio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir_Romaneio.Click
        Call Relatorio(5)

    End Sub

    Private Sub btn_Abrir_Ordem_Servico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Abrir_Ordem_Servico.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' The button acts only when the loaded header row carries a numeric service-order
            ' code.
            If IsNumeric(TbCabecalho("CD_ORDEM_SERVICO").Value) Then

                ' These shared values are set before the service-order form opens, with
                ' Codigo_Pesquisado holding the order to show.
                frm_Nome = "CHAMOU_CADASTRO"
                frm_Chamou = Me.Name

                Codigo_Pesquisado = TbCabecalho("CD_ORDEM_SERVICO").Value
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Ordem Serviço Padrão." : Application.DoEvents()

                Dim Txt As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_TELA_ORDEM_SERVICO_ABRIR", "TBL_CONFIGURACOES_ORDEM_SERVICO", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)

                If IsNumeric(Txt) Then

                    ' Txt is a string compared with numeric cases. "0" opens the standard form and
                    ' "1" does nothing. Any other number also does nothing, while a non-numeric
                    ' result falls back to the standard form.
                    Select Case Txt
                        Case 0
                            ' A live instance is disposed before CentraMDIFilho is called, as in
                            ' the fallback branch below.
                            If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                            CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                        Case 1
                            'NÃO EXISTE ATUALMENTE
                    End Select
                Else
                    If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                    CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                End If

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_Embalagem_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Embalagem.GotFocus
        ' Unlike the work-site box, this one passes 0 as ComFocus's last argument.
        Call ComFocus(txt_Tipo_Embalagem, "Código do Tipo de Embalagem.", 0)
    End Sub

    Private Sub txt_Tipo_Embalagem_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo_Embalagem.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Tipo_Embalagem_Click(sender, e)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Formata_Campos runs before the question, so the fields are formatted even when
                ' the user answers No.
                Call Formata_Campos()

                If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    If IsNumeric(lbl_Cod.Text) Then
                        Dim Txt As String = ""
                        ' Any numeric receipt number linked to this quote blocks the save. The
                        ' quote code is put in Codigo_Pesquisado and Localizar is called before
                        ' leaving.
                        Txt = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                        If IsNumeric(Txt) Then
                            MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & _
                                    "Cupom Fiscal Nr.: " & Txt, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If IsNumeric(lbl_Cod.Text) Then
                                Codigo_Pesquisado = lbl_Cod.Text
                                Call Localizar()
                            End If
                            Exit Sub
                        End If

                        ' Both printed-document checks take the quote code and True. Either one
                        ' returning True stops the save.
                        If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If

                        If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                            Exit Sub
                        End If
                    End If

                    ' Gravar_Itens(0) is also reached when lbl_Cod is not numeric, in which case
                    ' none of the receipt or document checks run.
                    Call Gravar_Itens(0)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_Embalagem_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_Embalagem.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_Embalagem_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Embalagem.LostFocus
        ' LostFocus passes 1 to SemFocus even though GotFocus passed 0 to ComFocus.
        Call SemFocus(txt_Tipo_Embalagem, 1)
    End Sub

End Class
