' Collects a surcharge for the open sale, either as a percentage or as a fixed amount, and stores
' it on the sale's TBL_PDV row. Confirming normalizes the typed value and rejects a percentage of
' 100 or more, or an amount not below the receipt total. It then reads the current subtotal, from
' the device or from the main form depending on the configured printer model, to turn a percentage
' into money. Each accepted branch records the mode in X_ACRESCIMO, disables the main form's
' surcharge menu item and leaves the result in the shared string Variaveis.Vl_Acrescimo, which is
' rounded, written to VL_ACRESCIMO and followed by GravarMD5 on the same row. State is shared with
' the main sale form through its controls and the Variaveis globals rather than passed in.
Imports Pririro.Fiscal.ECF

Public Class frm_Acrescimos
    ''' <summary>
    ''' Built once in Load; only the first printer case reads it, to get the open receipt's
    ''' subtotal.
    ''' </summary>
    Private ImpressoraECF As ImpressoraFiscal
    ''' <summary>
    ''' Normalizes txt_Acrescimo so that later CDbl calls see a number: non-numeric text becomes 0,
    ''' then the value passes through CalcularValorComPrecisao and is shown with the "Standard"
    ''' format, which adds two decimals and group separators, so 1234,5 appears as 1.234,50 under a
    ''' comma-decimal culture.
    ''' </summary>
    Private Sub Formata_Campos()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            ' Input that is not a number, such as a blank field or a lone comma the key filter
            ' lets through, is replaced by 0 here rather than raising in CDbl.
            If IsNumeric(Me.txt_Acrescimo.Text) = False Then Me.txt_Acrescimo.Text = 0

            Me.txt_Acrescimo.Text = Format(CalcularValorComPrecisao(CDbl(Me.txt_Acrescimo.Text)), "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the surcharge. Nothing is written when validation fails; once a branch starts,
    ''' database updates are not undone if a later step throws, and the exception goes to
    ''' Trata_Erros with the form left open.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try

            ' Runs first so that text typed without leaving the field, which never passed through
            ' Validating, is still normalized before the CDbl conversions below.
            Formata_Campos()

            Dim __Forma_Pagamento() As String = Split(
            frm_Principal.cmb_FormaPagamento.Text, " - "
            )

            ' The same field means a percent or an amount depending on this check box; in percent
            ' mode 100 is refused and 99,99 passes.
            If X_DescPercentual.Checked = True Then
                If CDbl(txt_Acrescimo.Text) >= 100 Then
                    MsgBox("Acréscimo não pode ser Maior que ou Igual a 100%", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            Else
                ' Amount mode compares against the receipt total shown on the main form: with a
                ' total of 50,00, a surcharge of 50,00 is refused and 49,99 is accepted.
                If CDbl(txt_Acrescimo.Text) >= CDbl(frm_Principal.lbl_VlTotal_Venda.Text) Then
                    MsgBox("Acréscimo não pode ser Maior que ou Igual ao Valor do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            Dim __Valor As String = String.Empty

            ' A zero surcharge skips all device reads and flag writes; Vl_Acrescimo then keeps
            ' whatever value it already held and is written below only if non-empty.
            If CDbl(Me.txt_Acrescimo.Text) > 0 Then

                ' Each branch follows one pattern: obtain a subtotal, set X_ACRESCIMO to 0 for
                ' percent or 1 for amount, disable the main form's surcharge menu item, and set
                ' Vl_Acrescimo to percent times subtotal divided by 100, or to the typed amount.
                ' Branches differ in where the subtotal comes from and how its text is parsed.
                Select Case Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro 'PRIRIRO
#Region "PRIRIRO"

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            ' The subtotal comes from the ImpressoraFiscal object built in Load;
                            ' 10 percent of a 30,00 subtotal gives 3.
                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * Convert.ToDouble(ImpressoraECF.Cupom.SubTotal) / 100 'PRIRIRO

                        Else

                            ' In amount mode the text already formatted by Formata_Campos is
                            ' stored as it stands and is only normalized by the rounding step
                            ' after the Select.
                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If

#End Region
                    Case ModeloImpressora.Daruma 'Daruma
#Region "DARUMA"

                        Dim __Acrescimo As String = txt_Acrescimo.Text

                        ' The driver fills a preallocated 12-character buffer; a return other than
                        ' 1 is shown to the operator, and the code then goes on with whatever the
                        ' buffer holds.
                        __Valor = Space(12)

                        Variaveis.iRetorno = rCFSubTotal_ECF_Daruma(__Valor)

                        If Variaveis.iRetorno <> 1 Then
                            Call DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If

                        ' Val keeps the leading digits and drops padding and leading zeros, so a
                        ' buffer of 000000001850 becomes 1850.
                        __Valor = Val(__Valor)

                        ' The device reports cents without a separator, so the last two digits are
                        ' split off behind a comma: 1850 becomes 18,50, which CDbl reads as 18.5
                        ' under a comma-decimal culture.
                        __Valor = CalcularValorComPrecisao(CDbl(Mid(__Valor, 1, Len(__Valor) - 2) + "," + Microsoft.VisualBasic.Right(__Valor, 2)))

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            ' The typed value, captured into __Acrescimo before the device call,
                            ' is used here: 4 percent of 25,00 gives 1.
                            Variaveis.Vl_Acrescimo = CDbl(__Acrescimo) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = __Acrescimo

                        End If
#End Region

                    ' Two models share this branch, which talks to the device through the FiscNet
                    ' helper calls.
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'STONE / URANO

#Region "URANO"

                        If Me.txt_Acrescimo.Text > 0 Then

                            frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto no SubTotal do Cupom."

                            Application.DoEvents()

                            ' These models refuse a surcharge when the sale already has a subtotal
                            ' discount; the form closes with frm_Chamou cleared and nothing
                            ' written to the database.
                            If Variaveis.Vl_Desconto > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Desconto no SubTotal!" + vbCr + _
                                       "Este Modelo De ECF Não Permite Efetuar o Acréscimo," + vbCr + _
                                       "Quando Houver Desconto No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = ""
                                Me.Dispose()
                                Exit Sub
                            End If
                        End If

                        __Valor = Space(20)

                        ' Reads the net document total into a 20-character buffer; if the helper
                        ' reports failure the handler returns at once, leaving the form open and
                        ' TBL_PDV untouched.
                        If FiscNet_Obtem_Retornos(__Valor, "Atualiza SubTotal", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) = False Then Exit Sub

                        ' A non-numeric reply is treated as a zero subtotal, which makes any
                        ' percentage surcharge 0.
                        If IsNumeric(__Valor) = False Then __Valor = 0

                        __Valor = CalcularValorComPrecisao(CDbl(__Valor))

                        ' Called after the reply has been read and before the database writes.
                        FiscNet_Limpa_Parametros()

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                        End If

                        frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False

                        If X_DescPercentual.Checked = True Then

                            ' This subtotal is already in decimal form, so no cents split is
                            ' applied, unlike the digit-string branches.
                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If
#End Region

                    Case ModeloImpressora.Epson 'EPSON
#Region "EPSON"

                        __Valor = Space(20)

                        ' This subtotal call returns 0 on success, whereas the other drivers here
                        ' return 1; a nonzero code is passed to the check routine and processing
                        ' continues.
                        Variaveis.iRetorno = EPSON_Fiscal_Obter_SubTotal(__Valor)
                        If Not Variaveis.iRetorno = 0 Then
                            Call Epson_Verifica_iRetorno_Impressora("Acrescimos - EPSON_Fiscal_Obter_SubTotal")
                        End If

                        __Valor = Val(__Valor)

                        ' The cents split runs only for a positive value; a zero subtotal becomes
                        ' the string 0, too short to split, and is passed through as it is.
                        If CDbl(__Valor) > 0 Then
                            __Valor = CalcularValorComPrecisao(CDbl(Mid(__Valor, 1, Len(__Valor) - 2) + "," + Microsoft.VisualBasic.Right(__Valor, 2)))
                        Else
                            __Valor = CalcularValorComPrecisao(CDbl(__Valor))
                        End If

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100
                            ' In percent mode a result with no decimal part, such as 45, is padded
                            ' to 45,00. Values starting with 0, and values of four or more
                            ' characters, are left as they are, and the rounding step after the
                            ' Select runs on all of them.
                            If Microsoft.VisualBasic.Mid(Variaveis.Vl_Acrescimo, 1, 2) <> "0," Then
                                If Len(Variaveis.Vl_Acrescimo) >= 2 And Len(Variaveis.Vl_Acrescimo) < 4 And InStr(Variaveis.Vl_Acrescimo, ",") = 0 Then
                                    Variaveis.Vl_Acrescimo = Variaveis.Vl_Acrescimo + ",00"
                                End If
                            End If
                        Else
                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text
                        End If
#End Region
                    ' Besides the subtotal discount check, this model also refuses a surcharge
                    ' when any item of the sale is flagged as a service.
                    Case ModeloImpressora.ElginX5 'ELGIN
#Region "ELGIN"

                        If Me.txt_Acrescimo.Text > 0 Then

                            frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto no SubTotal do Cupom."

                            Application.DoEvents()

                            If Variaveis.Vl_Desconto > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Desconto no SubTotal!" + vbCr + _
                                       "Este Modelo De ECF Não Permite Efetuar o Acréscimo," + vbCr + _
                                       "Quando Houver Desconto No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = ""
                                Me.Dispose()
                                Exit Sub
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Existencia de Venda de Serviços no Cupom."
                        Application.DoEvents()

                        ' Busca_Count counts TBL_PDV_ITENS rows of this PDV with X_SERVICO = 1;
                        ' any count above zero closes the form without writing.
                        If CInt(Busca_Count("dbo.TBL_PDV_ITENS", "CD_PDV = " & frm_Principal.st_PDV.Text & " AND X_SERVICO = 1")) > 0 Then
                            MsgBox("A T E N Ç Ã O ! ! !" + vbNewLine + _
                            "Este Cupom Fiscal Possui Serviços!" + vbCr + _
                            "Este Modelo De ECF Não Permite Efetuar o ACRÉSCIMO," + vbCr + _
                            "Quando Houver Serviços no mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Variaveis.frm_Chamou = ""
                            Me.Dispose()
                            Exit Sub
                        End If

                        ' A 14-character buffer receives the subtotal as a digit string with two
                        ' implied decimals, split into whole units and cents below, as in the
                        ' second branch.
                        __Valor = Space(14)

                        Variaveis.iRetorno = Elgin_SubTotal(__Valor)
                        If Not Variaveis.iRetorno = 1 Then
                            Call Elgin_Verifica_iRetorno_Impressora("Acrescimos - Elgin_SubTotal")
                        End If

                        __Valor = CalcularValorComPrecisao(CDbl(Mid(__Valor, 1, Len(__Valor) - 2) + "," + Microsoft.VisualBasic.Right(__Valor, 2)))

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If
#End Region
                    ' Same buffer size and two-digit cents split as the preceding branch, but with
                    ' no discount or service checks.
                    Case ModeloImpressora.Sweda 'SWEDA

                        __Valor = Space(14)

                        Variaveis.iRetorno = ECF_SubTotal(__Valor)
                        If Not Variaveis.iRetorno = 1 Then
                            Call Sweda_Verifica_iRetorno_Impressora("Acrescimos - ECF_SubTotal")
                        End If

                        __Valor = CalcularValorComPrecisao(CDbl(Mid(__Valor, 1, Len(__Valor) - 2) + "," + Microsoft.VisualBasic.Right(__Valor, 2)))

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If

                    ' No device is queried; the subtotal is the main form's subtotal label plus
                    ' the surcharge already held minus the discount.
                    Case ModeloImpressora.Nfce

                        ' Example: a label of 100,00, a held surcharge of 0 and a 10,00 discount
                        ' give 90, so 5 percent yields 4,5 before rounding.
                        __Valor = CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text) + CDbl(Variaveis.Vl_Acrescimo) - CDbl(Variaveis.Vl_Desconto)

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If

                    ' Same computation as the previous branch, shared by the two CF-e models.
                    Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                        __Valor = CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text) + CDbl(Variaveis.Vl_Acrescimo) - CDbl(Variaveis.Vl_Desconto)

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(__Valor) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If

                    ' Refuses a surcharge on top of a subtotal discount, like the earlier model
                    ' branches.
                    Case ModeloImpressora.PririroUsb
                        If Me.txt_Acrescimo.Text > 0 Then

                            frm_Principal.st_Status.Text = "Aguarde... Verificando Desconto no SubTotal do Cupom."

                            Application.DoEvents()

                            If Variaveis.Vl_Desconto > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Desconto no SubTotal!" + vbCr + _
                                       "Este Modelo De ECF Não Permite Efetuar o Acréscimo," + vbCr + _
                                       "Quando Houver Desconto No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = ""
                                Me.Dispose()
                                Exit Sub
                            End If
                        End If

                        ' This device reply carries three implied decimals, so the split below
                        ' takes the last three digits: 18500 becomes 18,500.
                        __Valor = Space(15)

                        Variaveis.iRetorno = Pririro_FI_SubTotal(__Valor)
                        If Not Variaveis.iRetorno = 1 Then
                            Call Pririro_Verifica_iRetorno_Impressora("Acrescimos - Pririro_FI_SubTotal", False)
                        End If

                        __Valor = CalcularValorComPrecisao(CDbl(Mid(__Valor, 1, Len(__Valor) - 3) + "," + Microsoft.VisualBasic.Right(__Valor, 3)))

                        If X_DescPercentual.Checked = True Then
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        Else
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Acrescimos.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then

                            ' The percentage here is applied to the main form's subtotal label,
                            ' not to the value just read from the device.
                            Variaveis.Vl_Acrescimo = CDbl(Me.txt_Acrescimo.Text) * CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text) / 100

                        Else

                            Variaveis.Vl_Acrescimo = txt_Acrescimo.Text

                        End If
                End Select
                ' The surcharge in the cents the printer and the NFC-e charge: 5 % of 18,50 is 0,93.
                If IsNumeric(Variaveis.Vl_Acrescimo) Then Variaveis.Vl_Acrescimo = CStr(Math.Round(CDec(Variaveis.Vl_Acrescimo), 2, MidpointRounding.AwayFromZero))
            End If

            ' Runs even when the surcharge was zero and the block above was skipped, writing any
            ' value Vl_Acrescimo still holds.
            If Not Variaveis.Vl_Acrescimo = "" Then

                ' The stored text uses a comma decimal and possibly dot group separators, so dots
                ' are removed first and the comma then becomes a dot for SQL: 1.234,50 becomes
                ' 1234.50.
                ConexaoBd.CnBanco.Execute(String.Format(
                        "UPDATE TBL_PDV SET VL_ACRESCIMO = {0} WHERE CD_PDV = {1}",
                        Variaveis.Vl_Acrescimo.Replace(".", "").Replace(",", "."),
                        frm_Principal.st_PDV.Text
                    )
                )


            End If

            ' Called for this PDV's row after the update, whether or not VL_ACRESCIMO was written.
            Procedures.GravarMD5(
                String.Format("CD_PDV = {0}", frm_Principal.st_PDV.Text),
                "TBL_PDV",
                ""
            )


            ' Clearing frm_Chamou and disposing is the success exit; the two validation failures
            ' above return without either and leave the form open.
            Variaveis.frm_Chamou = ""
            Me.Dispose()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Acrescimos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The printer object is built before the field is formatted; if Construir throws, the error
    ''' goes to Trata_Erros, Formata_Campos is not reached and ImpressoraECF stays Nothing.
    ''' </summary>
    Private Sub frm_Acrescimos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ImpressoraECF = ImpressoraFiscal.Construir()
            Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching the database or Variaveis.frm_Chamou, unlike the confirm path.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Enter moves focus on by sending Tab, which also triggers Validating and so Formata_Campos.
    ''' </summary>
    Private Sub txt_Acrescimo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Acrescimo.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If

        ' Only digits, backspace and the comma are accepted; a dot or minus sign is swallowed, so
        ' a negative surcharge cannot be typed, and group separators appear only through
        ' Formata_Campos.
        Select Case e.KeyChar
            Case "0"c To "9"c
                e.Handled = False
            Case ControlChars.Back
                e.Handled = False
            Case ","c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Leaving the field reformats it; Formata_Campos never cancels the event, so focus always
    ''' moves on.
    ''' </summary>
    Private Sub txt_Acrescimo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Acrescimo.Validating
        Call Formata_Campos()
    End Sub

End Class
