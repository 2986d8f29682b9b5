' Cancels the discount or the surcharge on one item of the current sale. On confirm, the handler
' reads the item's stored values and sends the cancellation to the fiscal printer model chosen in
' Variaveis.Codigo_Modelo_Impressora. Only after that step does it zero the item's fields in
' TBL_PDV_ITENS and refresh the main form's subtotal. Load must run first: it picks the mode in
' X_Cancela_Desconto from frm_Nome and builds ImpressoraECF, and the confirm handler depends on
' both. frm_Chamou is set on load and cleared on confirm and on close, so other code can tell this
' form is open.
Imports Pririro.Fiscal.ECF

Public Class frm_Cancela_Descontos_Acrescimo_Item
    ''' <summary>
    ''' Starts in discount mode; Load switches to surcharge mode only when frm_Chamou is
    ''' "frm_Principal_Cancela_Acrescimo_Item". The confirm handler reads this flag twice: once to
    ''' choose which column to read and once to choose the branch.
    ''' </summary>
    Dim X_Cancela_Desconto As Boolean = True

    ''' <summary>
    ''' Created in Load by ImpressoraFiscal.Construir and used only by the ModeloImpressora.Pririro
    ''' cases. If Load failed before creating it, those cases raise an error that the confirm
    ''' handler's Catch reports, and no update runs.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' Only sets the status bar twice, so the visible result is "Pronto."; the confirm handler
    ''' calls it first to reset the status text.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Confirmar.Click
        Try
            Call Formata_Campos()

            Dim Trocos As String() = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")

            Dim X_Desconto As String = ""
            Dim X_Acrescimo As String = ""

            Dim X_Total_Item As String = ""
            Dim X_No_Item As String = ""

            ' Busca_MaxItem's result minus one, used only by the Epson branch to read VL_TOTAL.
            ' For example, a result of 6 makes the Epson lookup read item 5, not the item number
            ' typed in the box. This runs before the item number is validated.
            X_No_Item = CStr(Busca_MaxItem("CD_ITEM", "TBL_PDV_ITENS", "(CD_PDV = " & frm_Principal.st_PDV.Text & ")") - 1)

            ' The typed item number is concatenated straight into every SQL filter below, so an
            ' empty or non-numeric box must stop here.
            If Not IsNumeric(txt_NrItem.Text) Then
                MsgBox("Informe o Código do Item.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                Exit Sub
            End If

            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.ElginX5 Then
                ' On ElginX5 the item's X_SERVICO value is used as a Boolean. When it is True, the
                ' form closes without touching the printer or the database.
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_SERVICO", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND (CD_PDV = " & frm_Principal.st_PDV.Text & ")", "", "", False) Then
                    MsgBox("A T E N Ç Ã O ! ! !" & vbNewLine & "Em Impressoras Elgin X5, OPERAÇÃO DE CANCELAMENTO DE ACRÉSCIMO/DESCONTO no item só pode ser efetuado sobre PRODUTOS com ICMS.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Me.Dispose()

                    Exit Sub
                End If
            End If

            Select Case Variaveis.Codigo_Modelo_Impressora
                Case ModeloImpressora.Epson
                    X_Total_Item = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS", "(CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & X_No_Item & ")", "", "", False)
                Case Else
                    X_Total_Item = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_TOTAL", "TBL_PDV_ITENS", "(CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & txt_NrItem.Text & ")", "", "", False)
            End Select

            Dim X_Status As String = 0

            ' Only the column for the current mode is read; the other value stays "" and is turned
            ' into 0 just below.
            If X_Cancela_Desconto = True Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Cancelamento Desconto Item."

                Application.DoEvents()

                X_Desconto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_DESCONTO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & frm_Principal.st_PDV.Text, "", "", False)
            Else
                frm_Principal.st_Status.Text = "Aguarde... Verificando Cancelamento Acréscimo Item."

                Application.DoEvents()

                X_Acrescimo = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_ACRESCIMO_ITEM", "TBL_PDV_ITENS", "CD_ITEM = " & txt_NrItem.Text & " AND CD_PDV = " & frm_Principal.st_PDV.Text, "", "", False)
            End If

            ' An empty result or a non-numeric one, such as a missing row, becomes 0, so the
            ' numeric comparisons that follow cannot fail on text.
            If Not IsNumeric(X_Desconto) Then X_Desconto = 0

            If Not IsNumeric(X_Acrescimo) Then X_Acrescimo = 0

            If Not IsNumeric(X_Total_Item) Then X_Total_Item = 0

            ' A total of zero or less is treated as "item not found" and stops before any printer
            ' call. On Epson this checks the item from X_No_Item, not the typed one.
            If X_Total_Item <= 0 Then
                MsgBox("Nenhum Item Foi Encontrado Com o Código Informado!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                Exit Sub
            End If

            If X_Cancela_Desconto = True Then
                ' A discount can be cancelled only when the stored discount is positive; zero, or
                ' a value forced to 0 above, stops here.
                If X_Desconto <= 0 Then
                    MsgBox("O Item Informado Não Possui Desconto! " & vbNewLine & " Não é Possível Cancelar o Desconto Para Este Item.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Cancelando Desconto No Item."

                Application.DoEvents()

                ' Each branch stops before the database update when the printer refuses the
                ' cancellation. The Daruma, Elgin, Sweda and Pririro calls succeed with 1, and
                ' their checker decides whether to stop. The EPSON call succeeds with 0, and any
                ' other value always stops. Codes 4 and 8 always stop. Codes not listed send
                ' nothing to a printer and go straight to the update.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro

                        ' No return value is checked in this case. Only an exception from the call
                        ' stops the flow before the update, through the outer Catch.
                        ImpressoraECF.Cupom.CancelarAcrescimoDescontoItem(txt_NrItem.Text, TipoOperacao.Desconto)

                    Case ModeloImpressora.Daruma

                        iRetorno = iCFCancelarDescontoItem_ECF_Daruma(txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            ' If the Daruma checker returns True for a non-1 code, the flow goes
                            ' on to the database update.
                            If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                Exit Sub
                            End If
                        End If

                    ' These models refuse the operation outright, so nothing is sent and nothing
                    ' is updated.
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                        MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESTE MODELO DE ECF!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                        Exit Sub

                    Case ModeloImpressora.Epson

                        ' True selects the discount; the surcharge branch passes False. No item
                        ' number is passed to this call.
                        iRetorno = EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item(True)

                        If iRetorno <> 0 Then
                            ' The checker's result is ignored here; any non-zero code ends the
                            ' method.
                            Epson_Verifica_iRetorno_Impressora("Cancela Desconto Item - EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item")

                            Exit Sub
                        End If

                    Case ModeloImpressora.ElginX5

                        ' "D" asks for the discount; the surcharge branch sends "A" to the same
                        ' function.
                        iRetorno = Elgin_CancelaAcrescimoDescontoItemMFD("D", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If Elgin_Verifica_iRetorno_Impressora("Cancela Desconto Item - Elgin_CancelaAcrescimoDescontoItemMFD") = False Then
                                Exit Sub
                            End If
                        End If

                    Case ModeloImpressora.Sweda

                        iRetorno = ECF_CancelaAcrescimoDescontoItemMFD("D", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If Sweda_Verifica_iRetorno_Impressora("Cancela Desconto Item - ECF_CancelaAcrescimoDescontoItemMFD") = False Then
                                Exit Sub
                            End If
                        End If

                    Case ModeloImpressora.PririroUsb

                        iRetorno = Pririro_FI_CancelaAcrescimoDescontoItemMFD("D", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            ' The extra False argument is passed the same way in the surcharge
                            ' branch.
                            If Pririro_Verifica_iRetorno_Impressora("Cancela Desconto Item - Pririro_FI_CancelaAcrescimoDescontoItemMFD", False) = False Then
                                Exit Sub
                            End If
                        End If

                End Select

                ' The row is cleared only after the printer step, so the database never shows a
                ' cancellation that the printer rejected. CShort throws OverflowException above
                ' 32767, and the box accepts up to 9 digits. This handler catches only
                ' PririroException, so that error leaves the method.
                ConexaoBd.CnBanco.Execute("UPDATE TBL_PDV_ITENS SET VL_DESCONTO_ITEM = 0, PR_DESCONTO = 0, X_DESCONTO_CANCELADO = 1 WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                ' Runs after the UPDATE so the main form's subtotal reflects the cleared discount.
                Call frm_Principal.Atualiza_SubTotal()

                frm_Principal.st_Status.Text = "Pronto."

                Application.DoEvents()

            ElseIf X_Cancela_Desconto = False Then
                ' The surcharge path mirrors the discount path: check for a positive value, call
                ' the printer, then update the database.
                If X_Acrescimo <= 0 Then
                    MsgBox("O Item Informado Não Possui Acréscimo! " & vbNewLine & " Não é Possível Cancelar o Acréscimo Para Este Item.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Cancelando Acréscimo No Item."

                Application.DoEvents()

                ' Same per-model outcomes as the discount branch: Urano and ElginFitPadraoFiscnet
                ' stop, Epson stops on any non-zero code, and unlisted models skip straight to the
                ' update.
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro

                        ImpressoraECF.Cupom.CancelarAcrescimoDescontoItem(txt_NrItem.Text, TipoOperacao.Acrescimo)

                    Case ModeloImpressora.Daruma

                        iRetorno = iCFCancelarAcrescimoItem_ECF_Daruma(txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If DarumaFramework_Mostrar_Retorno_ECF(iRetorno) = False Then
                                Exit Sub
                            End If
                        End If

                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                        MsgBox("FUNÇÃO NÃO DISPONÍVEL PARA ESTE MODELO DE ECF!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                        Exit Sub

                    Case ModeloImpressora.Epson

                        iRetorno = EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item(False)

                        If iRetorno <> 0 Then
                            Epson_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item")

                            Exit Sub
                        End If

                    Case ModeloImpressora.ElginX5

                        iRetorno = Elgin_CancelaAcrescimoDescontoItemMFD("A", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If Elgin_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - Elgin_CancelaAcrescimoDescontoItemMFD") = False Then
                                Exit Sub
                            End If
                        End If

                    Case ModeloImpressora.Sweda

                        iRetorno = ECF_CancelaAcrescimoDescontoItemMFD("A", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If Sweda_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - ECF_CancelaAcrescimoDescontoItemMFD") = False Then
                                Exit Sub
                            End If
                        End If

                    Case ModeloImpressora.PririroUsb

                        iRetorno = Pririro_FI_CancelaAcrescimoDescontoItemMFD("A", txt_NrItem.Text)

                        If iRetorno <> 1 Then
                            If Pririro_Verifica_iRetorno_Impressora("Cancela Acrescimo Item - Pririro_FI_CancelaAcrescimoDescontoItemMFD", False) = False Then
                                Exit Sub
                            End If
                        End If

                End Select

                ' Like the discount update, this comes after the printer step, and CShort limits
                ' the item number to the Short range.
                ConexaoBd.CnBanco.Execute("UPDATE TBL_PDV_ITENS SET VL_ACRESCIMO_ITEM = 0, PR_ACRESCIMO = 0, X_ACRESCIMO_CANCELADO = 1 WHERE (CD_PDV = " & frm_Principal.st_PDV.Text & ") AND (CD_ITEM = " & CShort(txt_NrItem.Text) & ")")

                ' Refreshes the main form's totals now that the surcharge is cleared.
                Call frm_Principal.Atualiza_SubTotal()

                frm_Principal.st_Status.Text = "Pronto."

                Application.DoEvents()
            End If

            ' Cuts the discount text to two decimal places when the part after the comma compares
            ' numerically above 2. For example, "12,345" gives "12" and "345"; 345 > 2, so the
            ' result is "12,34". "3,5" stays "3,5" because Mid keeps the single digit.
            Dim X_Desconto_Valor As String() = Split(X_Desconto, ",")

            If X_Desconto_Valor.Length > 1 Then
                If X_Desconto_Valor(1) > 2 Then
                    X_Desconto = X_Desconto_Valor(0) & "," & Mid(X_Desconto_Valor(1), 1, 2)
                End If
            End If

            ' Same two-decimal cut for the surcharge text. For example, "7,891" becomes "7,89".
            Dim X_Acrescimo_Valor As String() = Split(X_Acrescimo, ",")

            If X_Acrescimo_Valor.Length > 1 Then
                If X_Acrescimo_Valor(1) > 2 Then
                    X_Acrescimo = X_Acrescimo_Valor(0) & "," & Mid(X_Acrescimo_Valor(1), 1, 2)
                End If
            End If

            ' Cleared before Dispose; FormClosed clears it again on any other way of closing.
            frm_Chamou = ""

            ' Ends the form after a successful cancellation; every early Exit Sub above leaves the
            ' form open for another try, except the ElginX5 rule at the top.
            Me.Dispose()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Cancela_Descontos_Acrescimo_Item_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Resets the shared marker whatever way the form closes, including the Cancel button.
        frm_Chamou = ""

        Call Libera_Form(Me)
    End Sub

    Private Sub frm_Cancela_Descontos_Acrescimo_Item_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Passed to Enter_Tab with the form and the key event on every key press the form
            ' receives.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "natureza do evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Cancela_Descontos_Acrescimo_Item_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' frm_Nome must be set by the caller before this form loads, because it alone decides
            ' discount or surcharge mode.
            frm_Chamou = frm_Nome

            If frm_Chamou = "frm_Principal_Cancela_Acrescimo_Item" Then
                X_Cancela_Desconto = False
            End If

            ' Built once per form instance and kept for the Pririro cases of the confirm handler.
            ImpressoraECF = ImpressoraFiscal.Construir()

            ' Adds the main form's standard message to this window's title only when that message
            ' is not empty.
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

            Application.DoEvents()

            ' Leaves the status bar showing "Pronto." once loading finishes.
            Call Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        ' Closes without calling the printer or changing the database.
        Me.Dispose()
    End Sub

    Private Sub txt_NrItem_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrItem.KeyPress
        ' Enter moves focus like Tab; digits and Backspace pass through; every other key is
        ' swallowed, so typing alone keeps the box to digits.
        If e.KeyChar = ChrW(13) Then
            SendKeys.Send("{TAB}")

        ElseIf e.KeyChar >= "0" AndAlso e.KeyChar <= "9" Then
            e.Handled = False

        ElseIf e.KeyChar = ChrW(Keys.Back) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
