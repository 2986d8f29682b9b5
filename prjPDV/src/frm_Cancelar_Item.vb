' Cancels one item of the sale open on the main form. The item number is checked and confirmed,
' then the cancel command goes to whichever fiscal device model is configured. After that the item
' row is flagged X_CANCELADO and its stock and kardex entries are reversed. For NFC-e the row is
' deleted outright and the remaining items are renumbered. State is shared through frm_Principal
' (PDV number, subtotal, discount dictionary) and Variaveis (printer model, return codes), and
' Load must run before confirming because it builds the printer object one branch uses.
Imports Mivorio.Empresarial.DBO
Public Class frm_Cancelar_Item
    ''' <summary>
    ''' Created in Load and used only by the ModeloImpressora.Pririro branch of the confirm handler.
    ''' </summary>
    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            Dim iCancelar As String
            ' The key filter below only limits typing to digits and Backspace, so this check is
            ' what stops empty or pasted non-numeric text before the CShort conversions further
            ' down.
            If Not IsNumeric(txt_NrItem.Text) Then
                MsgBox("O Código do Item deve ser Informado.", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Cancelamento do Item " & txt_NrItem.Text & " ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            frm_Principal.lbl_Produto.Text = "Aguarde... Excluindo Dados do Produto."
            ' DoEvents lets the label repaint before the blocking database and printer calls that
            ' follow.
            Application.DoEvents()

            ' iCancelar receives the item's VL_TOTAL as text for this PDV and item number. Most
            ' branches below send the cancel command only when this value is numeric, so an item
            ' number with no numeric total skips the device call.
            iCancelar = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS", "CD_ITEM = " & CShort(txt_NrItem.Text) & " AND CD_PDV = " & frm_Principal.st_PDV.Text, "", "", False)

            ' Success codes differ per model: some branches treat a return of 1 as success, others
            ' 0. The Pririro, ElginX5 and PririroUsb branches do not test iCancelar at all.
            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro ' Pririro
                    ImpressoraECF.Cupom.CancelarItem(CShort(txt_NrItem.Text))
                    If ImpressoraECF.Cupom.UltimoItemCancelado Is Nothing Then
                    End If
                    frm_Principal.Atualiza_SubTotal()
                Case ModeloImpressora.Daruma ' Daruma
                    If IsNumeric(iCancelar) Then
                        Variaveis.iRetorno = iCFCancelarItem_ECF_Daruma(txt_NrItem.Text)
                        If Variaveis.iRetorno <> 1 Then
                            Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If
                        frm_Principal.Atualiza_SubTotal()
                    End If
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet ' SchalterMP4200TH FiscNet ou SchalterBlueTooth
                    If IsNumeric(iCancelar) Then

                        FiscNet_Limpa_Parametros()
                        DLLG2_AdicionaParam(iRetorno_FiscNet, "NumItem", txt_NrItem.Text, 4)
                        DLLG2_ExecutaComando(iRetorno_FiscNet, "CancelaItemFiscal")

                        '01 - Comando FiscNet - DLLG2_ExecutaComando - CancelaItem
                        If Not FiscNet_Verifica_iRetorno_Impressora("Cancelar Item - DLLG2_ExecutaComando: CancelaItemFiscal", True) Then
                            Exit Sub
                        End If
                        frm_Principal.Atualiza_SubTotal()
                    End If
                Case ModeloImpressora.Epson     ' EPSON
                    If IsNumeric(iCancelar) Then
                        ' Format with "000" left-pads the item number to three digits, so item 7
                        ' is sent as "007".
                        Variaveis.iRetorno = EPSON_Fiscal_Cancelar_Item(Format(CDbl(txt_NrItem.Text), "000"))
                        If Variaveis.iRetorno <> 0 Then
                            Call Epson_Verifica_iRetorno_Impressora("Cancelar Item - EPSON_Fiscal_Cancelar_Item")
                        End If
                        frm_Principal.Atualiza_SubTotal()
                    End If
                Case ModeloImpressora.ElginX5     ' ELGIN
                    Variaveis.iRetorno = Elgin_CancelaItemGenerico(txt_NrItem.Text)
                    If Variaveis.iRetorno <> 0 Then
                        Call Elgin_Verifica_iRetorno_Impressora("Cancelar Item - Elgin_CancelaItemGenerico")
                    End If
                    frm_Principal.Atualiza_SubTotal()
                Case ModeloImpressora.Sweda     ' SWEDA ou ECF_PRIRIRO
                    If IsNumeric(iCancelar) Then
                        Variaveis.iRetorno = ECF_CancelaItemGenerico(Format(CDbl(txt_NrItem.Text), "000"))
                        If Variaveis.iRetorno <> 1 Then
                            Call Sweda_Verifica_iRetorno_Impressora("Cancelar Item - ECF_CancelaItemGenerico")
                        End If

                        frm_Principal.Atualiza_SubTotal()
                    End If
                Case ModeloImpressora.Nfce 'Urano
                    If IsNumeric(iCancelar) Then
                        frm_Principal.st_Status.Text = "Aguarde... Cancelando Item."
                        Application.DoEvents()
                        ' NFC-e has no device command, so the row is flagged cancelled here. The
                        ' second Select below leaves this model out so it is not flagged twice.
                        CnBanco.Execute("UPDATE TBL_PDV_ITENS SET X_CANCELADO = 1 WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                        frm_Principal.Atualiza_SubTotal()
                    End If

                Case ModeloImpressora.PririroUsb 'Pririro
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_CancelaItemGenerico(txt_NrItem.Text)
                    If Variaveis.iRetorno <> 1 Then
                        Call Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Cancelar Item - Pririro_FI_CancelaItemGenerico", False)
                    End If
                    frm_Principal.Atualiza_SubTotal()
                Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                    If IsNumeric(iCancelar) Then
                        frm_Principal.st_Status.Text = "Aguarde... Cancelando Item."
                        Application.DoEvents()
                        CnBanco.Execute("UPDATE TBL_PDV_ITENS SET X_CANCELADO = 1 WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                        frm_Principal.Atualiza_SubTotal()
                    End If

            End Select

            Select Case Variaveis.Codigo_Modelo_Impressora
                ' This flags the item cancelled for the printer models after their command has
                ' run, regardless of the returned code. Schalter appears in this list but has no
                ' branch in the first Select.
                Case ModeloImpressora.Pririro, ModeloImpressora.Schalter, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                    frm_Principal.st_Status.Text = "Aguarde... Cancelando Item."
                    Application.DoEvents()
                    CnBanco.Execute("UPDATE TBL_PDV_ITENS SET X_CANCELADO = 1 WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")
            End Select

            ' ---------------------------------------------------------------------------
            Variaveis.cancelamentoItemDemaisDocumentos = iCancelar

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque."
            Application.DoEvents()

            Dim Consulta_Sql As String
            Dim Rst_PDV As New ADODB.Recordset

            With Rst_PDV
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Joins the sale header with the item row so one record supplies the company, PDV,
                ' item ID, date, branch, material and storage location needed below.
                Consulta_Sql = "SELECT DBO.TBL_PDV.CD_PDV, DBO.TBL_PDV_ITENS.CD_ID, DBO.TBL_PDV.DT_LANCAMENTO, DBO.TBL_PDV.CD_FILIAL, DBO.TBL_PDV.CD_EMPRESA, DBO.TBL_PDV_ITENS.CD_MATERIAL, " &
                                " DBO.TBL_PDV_ITENS.CD_ALMOXARIFADO " &
                                "FROM DBO.TBL_PDV INNER JOIN DBO.TBL_PDV_ITENS ON DBO.TBL_PDV.CD_PDV = DBO.TBL_PDV_ITENS.CD_PDV " &
                                "WHERE(DBO.TBL_PDV.CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_PDV, Consulta_Sql)
                Consulta_Sql = String.Empty
                ' RecordCount is reliable here because the cursor is client-side. If no row
                ' matches, no stock or kardex change is made.
                If Rst_PDV.RecordCount > 0 Then

                    ' Passes origin 44, the PDV number, the item's CD_ID, the launch date
                    ' formatted as six digits yyMMdd, the branch and the material to the stock
                    ' procedure.
                    CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & .Fields("CD_EMPRESA").Value & ", 44," &
                                        .Fields("CD_PDV").Value & ", " & .Fields("CD_ID").Value & ", '" &
                                        Format(.Fields("DT_LANCAMENTO").Value, "yyMMdd") & "', " &
                                        .Fields("CD_FILIAL").Value & ", " & .Fields("CD_MATERIAL").Value)

                    ' Both kardex deletes match on the item's position number CD_ITEM, whereas the
                    ' storage-location delete below matches on CD_ID.
                    CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " & vbTab & vbTab & "WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                    CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " & vbTab & vbTab & "WHERE (CD_ORIGEM = 44) AND (CD_LANCAMENTO = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                    ' Storage-location stock is only reversed when the item carries a numeric
                    ' CD_ALMOXARIFADO; a NULL value skips this block.
                    If Not IsDBNull(.Fields("CD_ALMOXARIFADO").Value) _
                                AndAlso IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then

                        frm_Principal.st_Status.Text = "AGUARDE... ATUALIZANDO ESTOQUE - ALMOXARIFADO."

                        RepositorioBaseEmpresarial.ObterInstancia.Query($"DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO WHERE (CD_ORIGEM = 44) And (CD_LANCAMENTO = {frm_Principal.st_PDV.Text}) And (CD_ITEM = {.Fields("CD_ID").Value})")

                        RepositorioBaseEmpresarial.ObterInstancia.Query($"SP_CALCULA_ESTOQUE_ALMOXARIFADO {.Fields("CD_ALMOXARIFADO").Value},{.Fields("CD_MATERIAL").Value}")

                    End If

                End If

                .Close()

            End With

            Rst_PDV = Nothing

            ' ---------------------------------------------------------------------------

            Select Case Variaveis.Codigo_Modelo_Impressora
                ' Only NFC-e physically deletes the row; every other model keeps it flagged as
                ' cancelled.
                Case ModeloImpressora.Nfce   'Urano
                    frm_Principal.st_Status.Text = "Aguarde... Excluíndo Item."
                    Application.DoEvents()

                    Dim desconto As Double

                    ' If the item has no entry in the discount dictionary, TryGetValue leaves
                    ' desconto at 0, so the subtraction changes nothing.
                    frm_Principal.listaProdutosDescontoDicionario.TryGetValue(Convert.ToInt32(txt_NrItem.Text), desconto)

                    ' The discount total is reduced only while it is positive.
                    If (frm_Principal.valorDescontoItemQuantidade > 0) Then
                        frm_Principal.valorDescontoItemQuantidade -= desconto
                    End If

                    CnBanco.Execute("DELETE FROM TBL_PDV_ITENS WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")
                    ' Renumbering must follow the delete so the remaining items stay numbered 1 to
                    ' n without a gap.
                    Atualiza_Item()
            End Select

            frm_Principal.lbl_Produto.Text = "Pronto."
            ' Disposing closes the form only after every step succeeded. Exceptions keep it open
            ' with the entered number.
            Me.Dispose()
        Catch ex As Pririro.PririroException
            MsgBox(ex.Message)
        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads all items of the current PDV in CD_ITEM order and rewrites them as 1, 2, 3 and so on.
    ''' Items 1, 2, 4, 5 after deleting 3 become 1, 2, 3, 4. Each new number is never greater than
    ''' the old one, and lower old numbers have already been moved, so each UPDATE matches only its
    ''' own row. The client-side recordset still holds the old values while the updates run.
    ''' </summary>
    Private Sub Atualiza_Item()
        Try
            Dim RST_PDV As New ADODB.Recordset
            Dim Consulta_Sql As String
            Dim CONT As Integer

            With RST_PDV
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Consulta_Sql = "SELECT * " & _
                               "FROM DBO.TBL_PDV_ITENS " & _
                               "WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") ORDER BY CD_ITEM"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RST_PDV, Consulta_Sql)
                Consulta_Sql = String.Empty
                If .RecordCount > 0 Then
                    CONT = 1
                    .MoveFirst()
                    While Not .EOF
                        ' The WHERE uses the old CD_ITEM read from the snapshot, not the new CONT
                        ' value.
                        CnBanco.Execute("UPDATE DBO.TBL_PDV_ITENS SET CD_ITEM = " & CONT & " WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        CONT = CONT + 1
                        .MoveNext()
                    End While
                End If
                .Close()
            End With
            RST_PDV = Nothing

        Catch Excecao As Exception

            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub frm_Cancelar_Item_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Form-level key presses are passed to Enter_Tab together with the form.
            Call Enter_Tab(Me, e)
        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Cancelar_Item_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' Builds the fiscal printer object before any confirm click can reach the branch that
            ' uses it.
            ImpressoraECF = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()

            ' When the main form has a default message set, it is appended to this window's title
            ' in parentheses.
            If (Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe)) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
        Catch Excecao As Exception
            Call Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrItem.KeyPress
        ' Enter moves focus as Tab would, digits and Backspace are accepted, and every other key
        ' is swallowed.
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c Then
            e.Handled = False
        ElseIf e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Closes the form without touching the device, the items or stock.
        Me.Dispose()
    End Sub
End Class
