' Lets the operator give a discount on the open sale, which is identified by frm_Principal.st_PDV,
' either as a percentage or as an amount depending on X_DescPercentual. Load sums the sale's
' items, refuses to open when every item is promotional, and otherwise builds the ImpressoraECF
' printer object. Formata_Campos keeps txt_Desconto numeric when the form loads, when focus leaves
' the box and before confirming. The confirm handler first checks general bounds, then asks
' CalcularMinimoVendaItens for items that would fall below their minimum price. It then selects on
' Variaveis.Codigo_Modelo_Impressora to get a subtotal and apply the payment method's maximum
' percentage and amount, opening frm_Autoriza_Credito when a limit is exceeded. On success it
' writes the discount mode and amount to TBL_PDV, calls GravarMD5 and disposes the form,
' exchanging data only through Variaveis fields, frm_Principal controls and the database.
Imports System.Text
Imports System.ComponentModel
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.DBO
Imports Pririro
Imports Pririro.Fiscal.ECF

''' <summary>
''' The form takes no constructor arguments. Its inputs are read from frm_Principal: st_PDV holds
''' the sale key, cmb_FormaPagamento the payment method and lbl_VlSubTotal_Venda the displayed
''' subtotal. Other inputs come from shared Variaveis fields. Its result goes back the same way,
''' through Variaveis.Vl_Desconto, the TBL_PDV row and the disabled discount menu entry on the main
''' form.
''' </summary>
Public Class frm_Descontos
    ''' <summary>
    ''' Assigned by ImpressoraFiscal.Construir in Load, and only when Load decides the form may
    ''' open. Only the ModeloImpressora.Pririro case of the confirm handler reads it, and it uses it
    ''' solely for Cupom.SubTotal, so every other printer model works without it.
    ''' </summary>
    Private ImpressoraECF As ImpressoraFiscal

    ''' <summary>
    ''' Normalises txt_Desconto so that every later CDbl on it sees a number. Text that IsNumeric
    ''' rejects becomes 0. The value is then passed through Funcoes.CalcularValorComPrecisao and
    ''' rendered with the "Standard" format, which gives two decimal places and group separators in
    ''' the current culture. The method runs on Load, on Validating and again at the start of the
    ''' confirm handler.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            '###FORMATA CAMPOS###
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            ' IsNumeric follows the current culture, so a value such as 12,5 is accepted where the
            ' comma is the decimal separator, while letters are not. Assigning 0 to Text relies on
            ' implicit conversion to the string "0".
            If Not IsNumeric(txt_Desconto.Text) Then
                txt_Desconto.Text = 0
            End If
            ' Worked example under a pt-BR culture: typing 1234,5 yields 1.234,50. The group dot
            ' does no harm, because CDbl parses the text back with the same culture wherever the
            ' confirm handler reads the box.
            txt_Desconto.Text = Format(Funcoes.CalcularValorComPrecisao(CDbl(txt_Desconto.Text)), "Standard")

            ' The status text goes back to "Pronto." only when formatting succeeds. When an
            ' exception occurs, the waiting message stays on the main form until another routine
            ' replaces it.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Trata_Erros receives the exception message, the name of the running method and the
            ' form name. Nothing is rethrown, so a caller such as the confirm handler carries on
            ' with whatever text the box held before the failure.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the typed discount in stages and stops at the first refusal with Exit Sub. Every
    ''' refusal happens before any UPDATE, so a refused discount leaves the sale row as it was and
    ''' the form open. Each authorization prompt follows one pattern: set Variaveis.frm_Chamou, show
    ''' frm_Autoriza_Credito through Centra_Pesquisa_Sem_Maximizar, then go on only when
    ''' Variaveis.X_Autorizou_Credito is True.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        Try

            ' Reformatting first means txt_Desconto holds parseable text. Every later comparison
            ' converts it with CDbl without checking it again.
            Call Formata_Campos()

            ' The combo text is read as "code - description", and Split on " - " leaves the code
            ' in element 0; for example "3 - Dinheiro" yields "3". Text with no separator gives a
            ' one-element array holding the whole text, so index 0 is always there.
            Dim Codigo_Forma_Pagamento() As String = Split(frm_Principal.cmb_FormaPagamento.Text, " - ")
            Dim Cd_Forma_Pagamento As Long
            ' Only a whole number is kept as the payment code. Anything else is replaced by the
            ' literal NULL, so the lookups below compare CD_FORMA_PAGAMENTO = NULL. Under standard
            ' SQL null comparison that matches no row, and any non-numeric lookup result is then
            ' turned into 0.
            If Long.TryParse(Trim(Codigo_Forma_Pagamento(0)), Cd_Forma_Pagamento) Then
                Codigo_Forma_Pagamento(0) = Cd_Forma_Pagamento.ToString()
            Else
                Codigo_Forma_Pagamento(0) = "NULL"
            End If
            ' The limits and derived values are kept as strings and converted with CDbl at each
            ' comparison. The IsNumeric resets to 0 keep those conversions from throwing when a
            ' lookup returns text that is not a number.
            Dim Percentual_Maximo_Desconto As String = ""
            Dim Vl_Max_Desconto As String = ""
            Dim Vl_Percentual As String = ""
            Dim Vl_Desconto_Percentual As String = ""
            ' These totals are filled only when promotional items are kept out of the discount,
            ' that is when X_Ratear_Desconto_Produto_Promocao is False. With the flag True they
            ' stay 0, and each printer case takes its base from the printer or from the subtotal
            ' label instead.
            Dim Vl_Total_Produtos_Promocao As Double = 0
            Dim Vl_Total_Produtos_Desconto As Double = 0
            Dim Vl_Total_Descontos As Double = 0

            ' When promotional items must not share the discount, the usable base is the coupon
            ' total minus the promotional items' totals and minus the discounts already given per
            ' item. All three sums are filtered by the sale key.
            If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then

                Dim X_Cupom As Double = Funcoes.Sum_Campo_Tabela("VL_TOTAL_CUPOM", "TBL_PDV", "CD_PDV = " & frm_Principal.st_PDV.Text)
                Vl_Total_Produtos_Promocao = Funcoes.Sum_Campo_Tabela("VL_TOTAL", "TBL_PDV_ITENS", "CD_PDV = " & frm_Principal.st_PDV.Text & " AND X_PROMOCAO = 1")
                Vl_Total_Descontos = Funcoes.Sum_Campo_Tabela("VL_DESCONTO_ITEM", "TBL_PDV_ITENS", $"CD_PDV = {frm_Principal.st_PDV.Text}")

                ' Worked example: VL_TOTAL_CUPOM 200, promotional items 50 and item discounts 10
                ' give a base of 140. This base feeds the two checks below and becomes the
                ' subtotal of every printer case while the flag is False.
                Vl_Total_Produtos_Desconto = X_Cupom - Vl_Total_Produtos_Promocao - Vl_Total_Descontos

                If X_DescPercentual.Checked = True Then
                    ' A percentage p is turned into money on the base, so p × base / 100 ≥ base
                    ' refuses any p of 100 or more whenever the base is positive. For example, 10
                    ' % of 140 is 14 and passes.
                    If CDbl(txt_Desconto.Text) * Vl_Total_Produtos_Desconto / 100 >= Vl_Total_Produtos_Desconto Then
                        MsgBox("Desconto não pode ser Maior ou Igual ao Valor Total dos Produtos sem Promoção.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If
                ElseIf CDbl(txt_Desconto.Text) >= Vl_Total_Produtos_Desconto Then
                    MsgBox("Desconto não pode ser Maior ou Igual ao Valor Total dos Produtos sem Promoção.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' These bounds apply whatever the promotion flag says. A percentage must be below 100,
            ' and an amount must be below the subtotal shown on the main form, so neither mode can
            ' take the whole coupon.
            If X_DescPercentual.Checked = True Then
                If CDbl(txt_Desconto.Text) >= 100 Then
                    MsgBox("Desconto não pode ser Maior ou Igual a 100%", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            Else
                ' lbl_VlSubTotal_Venda is parsed with CDbl, so it must hold a number in the
                ' current culture. When promotional items are excluded, the stricter base check
                ' above has already run, and this test adds the full-subtotal bound.
                If CDbl(txt_Desconto.Text) >= CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text) Then
                    MsgBox("Desconto não pode ser Maior ou Igual ao Valor do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            ' A discount of exactly 0 skips the minimum-price check, every payment limit and the
            ' whole printer Select. The handler goes straight to the saving steps at the end.
            If CDbl(txt_Desconto.Text) > 0 Then

                '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###

                '###PERCENTUAL###
                Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                ' The payment method's maximum percentage comes from
                ' TBL_FINANCEIRO_FORMAS_PAGAMENTO. A missing or non-numeric value becomes 0, and
                ' every later test checks the limit for > 0 before comparing, so 0 means no limit
                ' is configured.
                If Not IsNumeric(Percentual_Maximo_Desconto) Then
                    Percentual_Maximo_Desconto = 0
                End If

                ' Vl_Percentual and Vl_Desconto_Percentual are only computed inside the printer
                ' cases. Normalising them here means a case that never assigns them still leaves a
                ' numeric string.
                If Not IsNumeric(Vl_Percentual) Then
                    Vl_Percentual = 0
                End If

                '###VALOR###
                Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                ' The maximum amount is read the same way. In every case except
                ' ModeloImpressora.Pririro, the percentage branch reads PR_MAXIMO_DESCONTO again
                ' and the amount branch reads VL_MAXIMO_DESCONTO again from the same row. The
                ' other cap in each branch is the value loaded here.
                If Not IsNumeric(Vl_Max_Desconto) Then
                    Vl_Max_Desconto = 0
                End If

                If Not IsNumeric(Vl_Desconto_Percentual) Then
                    Vl_Desconto_Percentual = 0
                End If

                ' The minimum-price check always works in percent. An amount becomes its share of
                ' the displayed subtotal, so 15 off a subtotal of 150 gives 10, while a typed
                ' percentage is passed as it stands. The variable is a Decimal and is widened to
                ' the function's Double parameter.
                Dim Vl_Percentual_Desc_Max As Decimal = 0
                If Not X_DescPercentual.Checked Then
                    Vl_Percentual_Desc_Max = CDbl(txt_Desconto.Text) / CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text) * 100
                Else
                    Vl_Percentual_Desc_Max = CDbl(txt_Desconto.Text)
                End If

                ' The result holds one text line per item whose unit price after this percentage
                ' would fall below the material's minimum sale price. It is empty when no item
                ' does.
                Dim Resultado As String = CalcularMinimoVendaItens(Vl_Percentual_Desc_Max)

                ' A non-empty result only informs a user for whom buscarPermisssaoVendaUsuario
                ' returns True. Any other user must answer Yes, where No is the default button,
                ' and then pass frm_Autoriza_Credito before the handler goes on.
                If Not Resultado.Length = 0 Then
                    If Not Funcoes.buscarPermisssaoVendaUsuario(Variaveis.Codigo_Usuario) Then
                        ' The message lists the offending items, one per line, exactly as
                        ' CalcularMinimoVendaItens built them, so the operator sees the code, the
                        ' minimum price and the share of the discount for each.
                        Dim ResultadoMessage As MsgBoxResult = MsgBox($"Alguns itens do cupom ficaram com valor menor que o mínimo permitido para o desconto informado:{Environment.NewLine}{Resultado}. Autorizar?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                        If ResultadoMessage = MsgBoxResult.No Then
                            Exit Sub
                        Else
                            ' Here frm_Chamou receives the form name followed by "valorMinimo".
                            ' The payment-limit prompts below store only Me.Name, so the two kinds
                            ' of request reach the authorization form with different caller
                            ' values.
                            Variaveis.frm_Chamou = $"{Me.Name}valorMinimo"
                            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            ' The shared flag is read as soon as Centra_Pesquisa_Sem_Maximizar
                            ' returns. A False value ends the handler before anything is written.
                            If Not (Variaveis.X_Autorizou_Credito) Then
                                Exit Sub
                            End If
                        End If
                    Else
                        MsgBox($"Alguns itens do cupom ficaram com valor menor que o mínimo permitido para o desconto informado:{Environment.NewLine}{Resultado}", MsgBoxStyle.Information, "Atenção")
                    End If
                End If


                ' Each case gets a subtotal in its own way and repeats the payment-method checks
                ' against it. It then records the mode in TBL_PDV.X_DESCONTO, with 0 for a
                ' percentage and 1 for an amount, disables the main form's discount menu entry and
                ' puts the money amount in Variaveis.Vl_Desconto. A model not listed here gets
                ' none of that, so Vl_Desconto keeps its earlier value.
                Select Case Variaveis.Codigo_Modelo_Impressora

                    ' With the promotion flag True, this case takes its base straight from
                    ' ImpressoraECF.Cupom.SubTotal, so it needs the object built in Load. With the
                    ' flag False it reuses the non-promotional base computed before the Select.
                    Case ModeloImpressora.Pririro  '###PRIRIRO###

                        ' In percentage mode the typed value is compared directly with
                        ' PR_MAXIMO_DESCONTO. For example, 12 against a limit of 10 opens the
                        ' authorization form, and a refusal there ends the handler.
                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                                    Vl_Desconto_Percentual = Vl_Total_Produtos_Desconto * (CDbl(txt_Desconto.Text) / 100)
                                    If Not IsNumeric(Vl_Desconto_Percentual) Then
                                        Vl_Desconto_Percentual = 0
                                    End If
                                Else
                                    ' With the flag True the base is the subtotal reported by the
                                    ' Pririro printer object built in Load.
                                    Vl_Desconto_Percentual = CDbl(ImpressoraECF.Cupom.SubTotal) * (CDbl(txt_Desconto.Text) / 100)
                                    If Not IsNumeric(Vl_Desconto_Percentual) Then
                                        Vl_Desconto_Percentual = 0
                                    End If
                                End If

                                ' The prompt appears only when the computed amount is positive and
                                ' above the cap. A cap of 0 never gets this far, because the
                                ' enclosing test requires it to be positive.
                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' X_DESCONTO = 0 records that this sale's discount was entered as a
                            ' percentage. The amount itself is written later, after the Select.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            ' The amount is capped by the printer's coupon subtotal with >, so an
                            ' amount equal to that subtotal passes this test. Equality is refused
                            ' only by the earlier >= check against lbl_VlSubTotal_Venda.
                            If CDbl(txt_Desconto.Text) > CDbl(ImpressoraECF.Cupom.SubTotal) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            ' The typed amount is compared with VL_MAXIMO_DESCONTO; for example,
                            ' 30 with a cap of 25 opens the authorization form. Both checks in
                            ' this branch can prompt, one after the other, when both limits are
                            ' exceeded.
                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            ' The percentage cap also applies to an amount, turned into its share
                            ' of the base. For example, 14 on a base of 140 is 10 %, which is then
                            ' compared with PR_MAXIMO_DESCONTO.
                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                                    Vl_Percentual = CDbl(txt_Desconto.Text) / Vl_Total_Produtos_Desconto * 100
                                    If Not IsNumeric(Vl_Percentual) Then
                                        Vl_Percentual = 0
                                    End If
                                Else
                                    ' With the flag True the share is taken of the printer
                                    ' subtotal rather than of the non-promotional base. The same
                                    ' amount can therefore give a smaller percentage when
                                    ' promotional items are included.
                                    Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(ImpressoraECF.Cupom.SubTotal) * 100
                                    If Not IsNumeric(Vl_Percentual) Then
                                        Vl_Percentual = 0
                                    End If
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' X_DESCONTO = 1 records that the discount was entered as an amount.
                            ' The menu entry on the next line is disabled in both branches.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        ' A percentage becomes money as p / 100 × ImpressoraECF.Cupom.SubTotal and
                        ' is rounded through CalcularValorComPrecisao. For example, 10 % of 140
                        ' gives 14.
                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Desconto = Funcoes.CalcularValorComPrecisao(CDbl(txt_Desconto.Text) / 100 * CDbl(ImpressoraECF.Cupom.SubTotal))
                        Else
                            ' An amount is stored as the formatted text from the box, such as
                            ' "1.234,50". The saving step after the Select removes the group dot
                            ' and turns the comma into a decimal point.
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' With the flag True this case reads the subtotal through
                    ' rCFSubTotal_ECF_Daruma. A return code other than 1 is shown through
                    ' DarumaFramework_Mostrar_Retorno_ECF, but processing carries on with whatever
                    ' the buffer holds.
                    Case ModeloImpressora.Daruma  '###DARUMA###

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Subtotal_Venda As String = Space(12)
                        ' The local starts as 12 spaces so that the printer call has a buffer to
                        ' fill. With the flag False it is simply replaced by the non-promotional
                        ' base, converted implicitly from Double to text.
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto
                        Else
                            Variaveis.iRetorno = Daruma_ECF_FrameWork.rCFSubTotal_ECF_Daruma(Str_Subtotal_Venda)
                            If Not (Variaveis.iRetorno = 1) Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                            End If

                            ' The code treats the printer's text as an integer count of cents. Val
                            ' drops padding and leading zeros, and the next line puts a comma
                            ' before the last two digits. For example, "000000012345" becomes
                            ' 12345 and then "123,45", which CalcularValorComPrecisao rounds.
                            Str_Subtotal_Venda = Val(Str_Subtotal_Venda)
                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(Mid(Str_Subtotal_Venda, 1, Len(Str_Subtotal_Venda) - 2) & "," & Microsoft.VisualBasic.Right(Str_Subtotal_Venda, 2))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            ' In this case the percentage limit is read again just before use. The
                            ' amount cap compared a few lines below is still the one loaded before
                            ' the Select.
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percenutal Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                ' The base here is the subtotal obtained above. For example, 10 %
                                ' of 123,45 gives 12,345, which is compared with
                                ' VL_MAXIMO_DESCONTO.
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' The percentage mode is recorded only after both limit checks pass or
                            ' are authorized. An early exit above leaves X_DESCONTO and the menu
                            ' entry untouched.
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            ' An amount above the subtotal is refused outright, with no
                            ' authorization offered, and the operator can correct the value and
                            ' confirm again.
                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            ' The amount cap is read again here instead of reusing the value
                            ' loaded before the Select; both reads use the same payment code and
                            ' column.
                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                ' The share is taken of this case's subtotal; for example, 20 on
                                ' 200 gives 10 %.
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            ' Here the percentage result is formatted with "Standard", so it
                            ' always has two decimals and group separators in the current culture;
                            ' for example, 10 % of 150 gives "15,00" under pt-BR. Amounts are
                            ' stored as typed.
                            Variaveis.Vl_Desconto = Format(CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda), "Standard")
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' Two models share this case. A positive discount is refused when
                    ' Variaveis.Vl_Acrescimo shows a surcharge already on the subtotal. The form
                    ' is then disposed rather than left open, and frm_Chamou is cleared first.
                    Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet   '###URANO###

                        If CDbl(txt_Desconto.Text) > 0 Then

                            '###VERIFICANDO ACRÉSCIMO NO CUPOM###
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Acréscimo no SubTotal do Cupom."
                            ' DoEvents lets the status text repaint before the check continues on
                            ' the UI thread.
                            Application.DoEvents()

                            If CDbl(Variaveis.Vl_Acrescimo) > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Acréscimo no SubTotal!" & vbCr &
                                        "Este Modelo De ECF Não Permite Efetuar o Desconto," & vbCr &
                                        "Quando Houver Acréscimo No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                Variaveis.frm_Chamou = ""
                                Call MyBase.Dispose()
                                Exit Sub
                            End If
                        End If

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Subtotal_Venda As String = Space(20)
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            ' With the flag False, the 20-space buffer is replaced by the
                            ' non-promotional base, and no device call is made.
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto
                        Else
                            ' FiscNet_Obtem_Retornos fills the buffer with the net document total.
                            ' When it returns False the handler ends silently, with no message
                            ' from this form and nothing written.
                            If Urano_ECF.FiscNet_Obtem_Retornos(Str_Subtotal_Venda, "Atualiza SubTotal", "LeMoeda", "NomeDadoMonetario", "TotalDocLiquido", 7, True) = False Then
                                Exit Sub
                            End If
                            ' Non-numeric text falls back to 0. Unlike the Daruma, Epson, Elgin
                            ' and Sweda cases, no comma is inserted before the last two
                            ' characters, so the returned text is converted as it stands.
                            If Not IsNumeric(Str_Subtotal_Venda) Then
                                Str_Subtotal_Venda = 0
                            End If

                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(CDbl(Str_Subtotal_Venda))
                        End If

                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            ' The typed percentage is compared with the limit read just above. The
                            ' percentage and amount checks may each open the authorization form in
                            ' turn.
                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            ' An amount above the subtotal is refused without authorization. An
                            ' amount equal to the subtotal was already refused by the earlier >=
                            ' check against the displayed subtotal.
                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            ' The product is stored as a raw Double converted to text, so it can
                            ' carry many decimals. The step after the Select keeps only two; for
                            ' example, 7 % of 123,45 is 8,6415 and ends up as 8,64.
                            Variaveis.Vl_Desconto = CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda)
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' Only this case formats the flag-False base explicitly, with "F2" and a pt-BR
                    ' culture, so 140 becomes "140,00" with a comma decimal separator before later
                    ' CDbl calls.
                    Case ModeloImpressora.Epson  '###EPSON###

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Subtotal_Venda As String = Space(20)
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto.ToString("F2", New Globalization.CultureInfo("pt-BR"))
                        Else
                            ' For this call a return code of 0 means success, unlike the 1 checked
                            ' after the Daruma, Elgin and Sweda calls. Any other code is passed to
                            ' Epson_Verifica_iRetorno_Impressora, and processing carries on.
                            Variaveis.iRetorno = Epson_ECF.EPSON_Fiscal_Obter_SubTotal(Str_Subtotal_Venda)
                            If Not (Variaveis.iRetorno = 0) Then
                                Epson_ECF.Epson_Verifica_iRetorno_Impressora("Descontos - EPSON_Fiscal_Obter_SubTotal")
                            End If

                            ' Val drops padding and leading zeros, any comma is removed, and a
                            ' comma is then put before the last two digits. For example,
                            ' "0000012345" becomes 12345 and then "123,45".
                            Str_Subtotal_Venda = Val(Str_Subtotal_Venda)
                            Str_Subtotal_Venda = Str_Subtotal_Venda.Replace(",", "")
                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(Mid(Str_Subtotal_Venda, 1, Len(Str_Subtotal_Venda) - 2) & "," & Microsoft.VisualBasic.Right(Str_Subtotal_Venda, 2))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                ' The base is the subtotal read above. For example, 5 % of 300
                                ' gives 15, which is compared with VL_MAXIMO_DESCONTO.
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            ' The money amount is the percentage of the same subtotal that the
                            ' checks used; the two-decimal truncation after the Select still
                            ' applies.
                            Variaveis.Vl_Desconto = CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda)
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' Besides the surcharge refusal shared with other models, this case refuses
                    ' any coupon that holds an item marked X_SERVICO = 1. In both situations it
                    ' disposes the form instead of leaving it open.
                    Case ModeloImpressora.ElginX5  '###ELGIN###

                        If CDbl(txt_Desconto.Text) > 0 Then

                            '###VERIFICANDO ACRÉSCIMO NO CUPOM###
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Acréscimo no SubTotal do Cupom."
                            Application.DoEvents()

                            If CDbl(Variaveis.Vl_Acrescimo) > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Acréscimo no SubTotal!" & vbCr &
                                        "Este Modelo De ECF Não Permite Efetuar o Desconto," & vbCr &
                                        "Quando Houver Acréscimo No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                Variaveis.frm_Chamou = ""
                                Call MyBase.Dispose()
                                Exit Sub
                            End If
                        End If

                        '###VERIFICANDO SERVIÇOS NO CUPOM###
                        frm_Principal.st_Status.Text = "Aguarde... Verificando Existencia de Venda de Serviços no Cupom."
                        Application.DoEvents()

                        ' Busca_Count counts the sale's service items, and CInt converts the
                        ' result, so any count above 0 blocks the discount on this model.
                        If CInt(Funcoes.Busca_Count("dbo.TBL_PDV_ITENS", "CD_PDV = " & frm_Principal.st_PDV.Text & " AND X_SERVICO = 1")) > 0 Then
                            MsgBox("A T E N Ç Ã O ! ! !" & vbNewLine &
                                    "Este Cupom Fiscal Possui Serviços!" & vbCr &
                                    "Este Modelo De ECF Não Permite Efetuar o Desconto," & vbCr &
                                    "Quando Houver Serviços no mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                            Variaveis.frm_Chamou = ""
                            Call MyBase.Dispose()
                            Exit Sub
                        End If

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Subtotal_Venda As String
                        ' The 14-space buffer is allocated only when the printer is queried. With
                        ' the flag False the non-promotional base is used directly.
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto
                        Else
                            Str_Subtotal_Venda = Space(14)
                            Variaveis.iRetorno = Elgin_ECF.Elgin_SubTotal(Str_Subtotal_Venda)
                            ' Elgin_SubTotal signals success with 1. Any other code goes to
                            ' Elgin_Verifica_iRetorno_Impressora, and the buffer is still parsed
                            ' afterwards.
                            If Not (Variaveis.iRetorno = 1) Then
                                Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Descontos - Elgin_SubTotal")
                            End If

                            ' No Val is applied here, so the buffer text is split as it stands and
                            ' its last two characters become the cents. For example, "12345" gives
                            ' "123,45".
                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(Mid(Str_Subtotal_Venda, 1, Len(Str_Subtotal_Venda) - 2) & "," & Microsoft.VisualBasic.Right(Str_Subtotal_Venda, 2))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Desconto = CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda)
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' This case has no surcharge or service checks. Its flag-True subtotal comes
                    ' from ECF_SubTotal into a 14-space buffer, with 1 as the success code.
                    Case ModeloImpressora.Sweda  '###SWEDA###

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Subtotal_Venda As String
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto
                        Else
                            Str_Subtotal_Venda = Space(14)
                            Variaveis.iRetorno = ECF_ECF.ECF_SubTotal(Str_Subtotal_Venda)
                            If Not (Variaveis.iRetorno = 1) Then
                                ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Descontos - ECF_SubTotal")
                            End If

                            ' The last two characters become the cents. For example,
                            ' "0000000012345" yields "00000000123,45", and
                            ' CalcularValorComPrecisao then converts it and drops the leading
                            ' zeros.
                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(Mid(Str_Subtotal_Venda, 1, Len(Str_Subtotal_Venda) - 2) & "," & Microsoft.VisualBasic.Right(Str_Subtotal_Venda, 2))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Desconto = CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda)
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' No device is queried here. With the flag True the base is the main form's
                    ' subtotal label rounded through CalcularValorComPrecisao, and with the flag
                    ' False it is the non-promotional base.
                    Case ModeloImpressora.Nfce

                        '###OBTENDO SUBTOTAL###
                        Dim Str_Cupom_SubTotal As String
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Cupom_SubTotal = Vl_Total_Produtos_Desconto
                        Else
                            Str_Cupom_SubTotal = Funcoes.CalcularValorComPrecisao(CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Str_Cupom_SubTotal) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            ' The amount must not exceed the base chosen above; with promotional
                            ' exclusion that base is smaller than the full coupon.
                            If CDbl(txt_Desconto.Text) > CDbl(Str_Cupom_SubTotal) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Cupom_SubTotal) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Desconto = CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Cupom_SubTotal)
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' This case refuses a discount when a surcharge exists, like the Urano case,
                    ' but it reads its subtotal from the main form's label rather than from the
                    ' device.
                    Case ModeloImpressora.PririroUsb

                        If CDbl(txt_Desconto.Text) > 0 Then

                            '###VERIFICANDO ACRÉSCIMO NO CUPOM###
                            frm_Principal.st_Status.Text = "Aguarde... Verificando Acréscimo no SubTotal do Cupom."
                            Application.DoEvents()

                            If CDbl(Variaveis.Vl_Acrescimo) > 0 Then
                                MsgBox("Este Cupom Fiscal Possui Acréscimo no SubTotal!" & vbCr &
                                        "Este Modelo De ECF Não Permite Efetuar o Desconto," & vbCr &
                                        "Quando Houver Acréscimo No SubTotal Do Mesmo Cupom Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                Variaveis.frm_Chamou = ""
                                Call MyBase.Dispose()
                                Exit Sub
                            End If
                        End If

                        Dim Str_Subtotal_Venda As String
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Str_Subtotal_Venda = Vl_Total_Produtos_Desconto
                        Else
                            Str_Subtotal_Venda = Space(15)

                            '###OBTENDO SUBTOTAL###
                            Str_Subtotal_Venda = frm_Principal.lbl_VlSubTotal_Venda.Text
                            ' The label text is cut before its last three characters, on the
                            ' assumption that the third-last character is the decimal separator,
                            ' and the last two digits are rejoined with a comma. For example,
                            ' "1234,56" gives "1234" and "56", which makes "1234,56" again.
                            Str_Subtotal_Venda = Funcoes.CalcularValorComPrecisao(Mid(Str_Subtotal_Venda, 1, Len(Str_Subtotal_Venda) - 3) & "," & Microsoft.VisualBasic.Right(Str_Subtotal_Venda, 2))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Str_Subtotal_Venda) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            If CDbl(txt_Desconto.Text) > CDbl(Str_Subtotal_Venda) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Str_Subtotal_Venda) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            Variaveis.Vl_Desconto = (CDbl(txt_Desconto.Text) / 100 * CDbl(Str_Subtotal_Venda))
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If

                    ' Both models take the same path as the Nfce case. The subtotal is the
                    ' non-promotional base or the rounded label value, and no device is queried.
                    Case ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                        Dim Vl_Cupom_Subtotal As String

                        '###OBTENDO SUBTOTAL###
                        If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then
                            Vl_Cupom_Subtotal = Vl_Total_Produtos_Desconto
                        Else
                            Vl_Cupom_Subtotal = Funcoes.CalcularValorComPrecisao(CDbl(frm_Principal.lbl_VlSubTotal_Venda.Text))
                        End If

                        '###
                        '###VERIFICANDO PERCENTUAL/VALOR MÁXIMO DE DESCONTO DA FORMA DE PAGAMENTO###
                        '###

                        If X_DescPercentual.Checked = True Then
                            '###PERCENTUAL###
                            Percentual_Maximo_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Percentual_Maximo_Desconto) Then
                                Percentual_Maximo_Desconto = 0
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Percentual_Maximo_Desconto) Then
                                MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            '###VALOR###
                            If CDbl(Vl_Max_Desconto) > 0 Then
                                Vl_Desconto_Percentual = CDbl(Vl_Cupom_Subtotal) * (CDbl(txt_Desconto.Text) / 100)
                                If Not IsNumeric(Vl_Desconto_Percentual) Then
                                    Vl_Desconto_Percentual = 0
                                End If

                                If CDbl(Vl_Desconto_Percentual) > 0 AndAlso CDbl(Vl_Desconto_Percentual) > CDbl(Vl_Max_Desconto) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 0 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False

                        Else        '###FAZ DESCONTO EM VALOR

                            ' The amount must not exceed the base chosen above. Equality passes
                            ' this test but was already refused by the earlier check against the
                            ' displayed subtotal.
                            If CDbl(txt_Desconto.Text) > CDbl(Vl_Cupom_Subtotal) Then
                                MsgBox("Valor do Desconto não pode ser maior que o Valor Total do Cupom.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            Vl_Max_Desconto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento(0), "", "", False)
                            If Not IsNumeric(Vl_Max_Desconto) Then
                                Vl_Max_Desconto = 0
                            End If

                            If CDbl(Vl_Max_Desconto) > 0 AndAlso CDbl(txt_Desconto.Text) > CDbl(Vl_Max_Desconto) Then
                                MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Valor Máximo de Desconto Configurado: " & Vl_Max_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Variaveis.frm_Chamou = Me.Name
                                Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If Variaveis.X_Autorizou_Credito = False Then
                                    Exit Sub
                                End If
                            End If

                            If CDbl(Percentual_Maximo_Desconto) > 0 Then
                                Vl_Percentual = CDbl(txt_Desconto.Text) / CDbl(Vl_Cupom_Subtotal) * 100
                                If Not IsNumeric(Vl_Percentual) Then
                                    Vl_Percentual = 0
                                End If

                                If CDbl(Vl_Percentual) > 0 AndAlso CDbl(Vl_Percentual) > CDbl(Percentual_Maximo_Desconto) Then
                                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & "Percentual Máximo de Desconto Configurado: " & Percentual_Maximo_Desconto, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    Variaveis.frm_Chamou = Me.Name
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Variaveis.X_Autorizou_Credito = False Then
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                            frm_Principal.mnu_Outras_Funcoes_Desconto.Enabled = False
                        End If

                        If X_DescPercentual.Checked = True Then
                            ' The money amount is the percentage of the chosen base; for example,
                            ' 10 % of 150 gives 15.
                            Variaveis.Vl_Desconto = (CDbl(txt_Desconto.Text) / 100 * CDbl(Vl_Cupom_Subtotal))
                        Else
                            Variaveis.Vl_Desconto = txt_Desconto.Text
                        End If
                End Select

            End If

            '###CASO o campo desconto possua mais de 2 casas decimais após a vírgula ele dá problema na função Funcoes.CalcularValorComPrecisao(),
            '###desta forma, aqui será verificado se após a vírgula existem mais de dois números, se sim, serão pegos somentes dois números para retornar a
            '               maior precisão capturada na função acima (caso o desconto seja de R$1,50 ele pode virar 1,49999 o que iria acabar arredondando 1,49)
            Dim Vl_Desconto = Split(Variaveis.Vl_Desconto, ",")
            ' Only a value that has a comma followed by more than two characters is cut, and the
            ' cut truncates rather than rounds. For example, "8,6415" becomes "8,64", while "15"
            ' or "15,5" stay as they are.
            If Vl_Desconto.Length > 1 Then
                If Vl_Desconto(1).Length > 2 Then
                    Variaveis.Vl_Desconto = Vl_Desconto(0) & "," & Mid(Vl_Desconto(1), 1, 2)
                End If
            End If

            ' Saving is skipped when Vl_Desconto holds no text. The replace chain turns the pt-BR
            ' text into a SQL numeric literal by removing group dots and changing the decimal
            ' comma to a dot, so "1.234,50" becomes 1234.50.
            If Variaveis.Vl_Desconto <> "" Then
                ConexaoBd.CnBanco.Execute($"UPDATE TBL_PDV SET VL_DESCONTO = { Variaveis.Vl_Desconto.Replace(".", "").Replace(",", ".")} WHERE CD_PDV = { frm_Principal.st_PDV.Text}")
            End If

            ' GravarMD5 is called after both TBL_PDV updates, with the same CD_PDV filter used
            ' throughout the handler.
            GravarMD5($"CD_PDV = { frm_Principal.st_PDV.Text}", "TBL_PDV", "")

            ' Every path that closes this form clears frm_Chamou first, as the surcharge and
            ' service refusals and the FormClosed handler also do.
            Variaveis.frm_Chamou = ""
            Call MyBase.Dispose()


        Catch ex As Exception
            ' Any exception, such as a PririroException, a failed CDbl or a database error, is
            ' reported here and not rethrown to the caller.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a query over the sale's items joined to TBL_MATERIAIS that keeps every item whose
    ''' discounted unit price would fall below VL_MINIMO_VENDA. It formats those rows into one text
    ''' line each. The parameter is a percentage, such as 10 for 10 %, and the caller treats any
    ''' non-empty result as a reason to stop or ask for authorization.
    ''' </summary>
    Private Function CalcularMinimoVendaItens(valorDesconto As Double) As String
        Dim strSql As New StringBuilder
        Dim valorMinimoItens As List(Of DadosValorMinimo) = New List(Of DadosValorMinimo)
        Dim dados As RepositorioEmpresarial = New RepositorioEmpresarial
        Dim strReturn As New StringBuilder

        ' The percentage becomes a fraction, so 10 becomes 0,1, which the query uses both for the
        ' per-item share and for the price comparison.
        valorDesconto = valorDesconto / 100

        strSql.AppendLine("SELECT TBL_MATERIAIS.CD_MATERIAL as CodigoMaterial, TBL_MATERIAIS.VL_MINIMO_VENDA as ValorMinimo, ")
        ' ToString follows the current culture, so a decimal comma is swapped for a dot to form a
        ' valid SQL literal, as in 0,1 to 0.1. ValorRateado is the item's line total times the
        ' fraction, which is its share of the discount.
        strSql.AppendLine($"VL_TOTAL * { valorDesconto.ToString.Replace(",", ".")} as ValorRateado")
        strSql.AppendLine("FROM TBL_PDV_ITENS INNER JOIN TBL_MATERIAIS ON TBL_MATERIAIS.CD_MATERIAL = TBL_PDV_ITENS.CD_MATERIAL ")
        ' An item is kept when its minimum is above the unit price less its share. For example,
        ' with a unit price of 20 and a fraction of 0.1 the discounted price is 18, so an item
        ' whose minimum is 19 is listed and one whose minimum is 15 is not.
        strSql.AppendLine($"WHERE CD_PDV = {frm_Principal.st_PDV.Text} AND TBL_MATERIAIS.VL_MINIMO_VENDA > VL_UNITARIO - VL_UNITARIO * {valorDesconto.ToString.Replace(",", ".")}")

        ' The column aliases in the SELECT (CodigoMaterial, ValorMinimo, ValorRateado) match the
        ' DadosValorMinimo properties read below.
        valorMinimoItens = dados.BuscarTodosPorQuery(Of DadosValorMinimo)(strSql.ToString)

        ' A Nothing result is treated like an empty list, so the function returns empty text and
        ' the caller goes on without a prompt.
        If Not valorMinimoItens Is Nothing Then
            For Each item As DadosValorMinimo In valorMinimoItens
                ' Each item becomes "Produto: code|Valor Mínimo: x|Desconto Rateado: y", with the
                ' "F" format giving two decimals. AppendLine ends each line with a newline, so any
                ' match makes the result non-empty.
                strReturn.AppendLine($"Produto: {item.CodigoMaterial}|Valor Mínimo: {item.ValorMinimo.ToString("F")}|Desconto Rateado: {item.ValorRateado.ToString("F")}")
            Next
        End If

        Return strReturn.ToString
    End Function

    ''' <summary>
    ''' Closing the form by any means clears the caller marker and hands the form to
    ''' Procedures.Libera_Form, the same release call Load uses when it refuses to open.
    ''' </summary>
    Private Sub frm_Descontos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Variaveis.frm_Chamou = ""
        Call Procedures.Libera_Form(Me)

    End Sub

    ''' <summary>
    ''' Form-level key presses are passed, together with the form, to Procedures.Enter_Tab. Any
    ''' exception there is only reported through Trata_Erros.
    ''' </summary>
    Private Sub frm_Descontos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try

            Call Procedures.Enter_Tab(Me, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the form may open. It needs a sale with a positive item total and, when
    ''' promotional items are excluded from discounts, at least one item outside the promotion.
    ''' </summary>
    Private Sub frm_Descontos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' This sums the item totals of the sale. When the sum is 0 or less, the promotion
            ' checks are skipped and the form loads normally.
            Dim Vl_Cupom_Subtotal As String = Funcoes.Sum_Campo_Tabela("VL_TOTAL", "TBL_PDV_ITENS", "CD_PDV = " & frm_Principal.st_PDV.Text)
            Dim Vl_Cupom_Subtotal_Promocao As String = 0
            Dim X_Carrega_Form As Boolean = True


            If CDbl(Vl_Cupom_Subtotal) > 0 Then
                If Variaveis.X_Ratear_Desconto_Produto_Promocao = False Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Produtos Promoção."
                    Application.DoEvents()

                    ' This sums only the items marked X_PROMOCAO = 1. A non-numeric result, such
                    ' as none being found, is treated as 0.
                    Vl_Cupom_Subtotal_Promocao = Funcoes.Sum_Campo_Tabela("VL_TOTAL", "TBL_PDV_ITENS", "CD_PDV = " & frm_Principal.st_PDV.Text & " AND X_PROMOCAO = 1")
                    If Not IsNumeric(Vl_Cupom_Subtotal_Promocao) Then
                        Vl_Cupom_Subtotal_Promocao = 0
                    End If

                    ' When the promotional total equals the full total, every item is promotional
                    ' and nothing is left to discount. The form is then released instead of
                    ' loaded. For example, totals of 80 and 80 close the form, while 80 and 30
                    ' only show the warning that the discount applies to the other 50.
                    If CDbl(Vl_Cupom_Subtotal) = CDbl(Vl_Cupom_Subtotal_Promocao) Then
                        X_Carrega_Form = False
                        MsgBox("ATENÇÃO..." & vbNewLine & "TODOS OS PRODUTOS ESTÃO EM PROMOÇÃO!" & vbNewLine &
                               "DESCONTO NÃO SERÁ CALCULADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    ElseIf CDbl(Vl_Cupom_Subtotal_Promocao) > 0 Then
                        MsgBox("ATENÇÃO..." & vbNewLine & "O DESCONTO SERÁ CALCULADO SOMENTE AOS PRODUTOS SEM PROMOÇÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            End If

            ' The printer object is built only on this path, and Formata_Campos puts the box into
            ' its formatted numeric state before the operator types.
            If X_Carrega_Form = True Then
                ImpressoraECF = ImpressoraFiscal.Construir()
                Call Formata_Campos()
            Else
                Variaveis.frm_Chamou = ""
                ' The refused form is released through Libera_Form with frm_Chamou cleared, so the
                ' caller gets no discount and no database change.
                Call Procedures.Libera_Form(Me)
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling disposes the form without writing to TBL_PDV or changing Variaveis.Vl_Desconto.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click

        Call MyBase.Dispose()

    End Sub

    Private Sub txt_Desconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Desconto.KeyPress
        ' Enter is turned into a Tab press, so focus leaves the box and Validating reformats the
        ' value.
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If

        ' Only digits, Backspace and the comma get through; every other key, including "." and
        ' "-", is swallowed. Negative values and dot separators therefore cannot be typed, which
        ' fits the comma-based parsing and truncation used on save.
        Select Case e.KeyChar
            Case "0"c To "9"c
                e.Handled = False
            Case Chr(8)
                e.Handled = False
            Case ","c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Leaving the box reformats it, so a typed 15 shows as "15,00" under pt-BR before the operator
    ''' confirms.
    ''' </summary>
    Private Sub txt_Desconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_Desconto.Validating
        Call Formata_Campos()
    End Sub

End Class
