' Runs a dialog for paying open financial titles through TEF outside a sale. On load it lists the
' printer's non-fiscal totalizers (except supply and withdrawal entries) using the API of the
' configured ECF model, then opens the title search form. The search must leave a title ID in
' lbl_ID and a value in txt_VlPagamento, or the dialog closes. On confirm the amounts are
' normalized by Formata_Campos and checked against the remaining balance plus interest. The
' results go into shared module-level variables and the dialog ends with DialogResult.OK; Cancel
' only sets DialogResult.Cancel.
Imports Pririro.Fiscal.ECF

Public Class frm_Pagamento_Avuslo_TEF

    ''' <summary>
    ''' Printer object from the Pririro library, built only in the load branch for that model, where
    ''' its non-fiscal totalizers are read.
    ''' </summary>
    Dim ImpressoraECF As ImpressoraFiscal

    Private Sub Formata_Campos()

        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."

            ' Blank or non-numeric entries become 0, so the Standard format below and the CDbl
            ' calls in btn_Confirmar_Click always receive a number.
            If IsNumeric(txt_VlPagamento.Text) = False Then
                txt_VlPagamento.Text = 0
            End If
            If IsNumeric(txt_VlSaldo.Text) = False Then
                txt_VlSaldo.Text = 0
            End If
            If IsNumeric(txt_VlJuros.Text) = False Then
                txt_VlJuros.Text = 0
            End If

            ' Standard gives two decimal places with thousands separators in the current culture,
            ' so all three boxes share one text form.
            txt_VlPagamento.Text = Format(txt_VlPagamento.Text, "Standard")
            txt_VlSaldo.Text = Format(txt_VlSaldo.Text, "Standard")
            txt_VlJuros.Text = Format(txt_VlJuros.Text, "Standard")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Confirmar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Confirmar.Click

        Call Formata_Campos()

        ' The test compares the formatted text, so it depends on Formata_Campos having run just
        ' above.
        If txt_VlPagamento.Text <= "0,00" Then
            MsgBox("O VALOR DEVE SER MAIOR QUE ZERO!", vbExclamation, My.Application.Info.Title)
            txt_VlPagamento.Focus()
            Exit Sub
        End If

        ' Results are passed out through module-level variables rather than returned by the form;
        ' the load handler clears most of them, so a cancelled dialog leaves them empty.
        Vl_Pagamento_TEF_Avulso = txt_VlPagamento.Text
        Vl_Juros_TEF_Avulso = txt_VlJuros.Text
        Ds_Forma_Pagamento_Avulso = cmb_FormaPagamento.Text
        Cod_Pagamento_TEF_Avulso = lbl_ID.Text
        Cod_Pagamento_TEF_Avulso_NFCe = lbl_Cod_Lancamento.Text

        ' Recupera o Índice Do ECF Vinculado
        Dim DsTotal() As String
        Dim VlRestante As Double

        ' The payment method combo text starts with its numeric code before " - "; for "3 -
        ' CARTAO", DsTotal(0) is "3", which CInt turns into 3.
        DsTotal = Split(cmb_FormaPagamento.Text, " - ")

        ' The payment may cover the balance plus interest. With a balance of 100,00 and interest
        ' of 5,00 the limit is 105; a payment of 110 passes only if the method allows change.
        VlRestante = CDbl(txt_VlSaldo.Text) + CDbl(txt_VlJuros.Text)

        If VerificarValorTroco(CInt(DsTotal(0)), txt_VlPagamento.Text, VlRestante.ToString) Then

            ' The listed model codes take the first two characters, which is the "00" index prefix
            ' written by the load handler. Daruma takes the text from the fifth character onward.
            ' Any other model leaves the value at the empty string set on load.
            Select Case Codigo_Modelo_Impressora
                Case 1, 4 To 11
                    Ds_Indice_Totalizador_Nao_Fiscal = Mid(cmb_Tipo_Pagamento.Text, 1, 2)
                Case ModeloImpressora.Daruma
                    Ds_Indice_Totalizador_Nao_Fiscal = Mid(cmb_Tipo_Pagamento.Text, 5, Len(cmb_Tipo_Pagamento.Text))
                Case Else

            End Select

            ' Rede_TEF is cleared on load and filled only here, so it is non-empty only after a
            ' confirmed dialog.
            Rede_TEF = cmb_Rede.Text
            Me.DialogResult = DialogResult.OK
            Me.Close()

        End If

    End Sub

    Private Sub frm_Pagamento_Avuslo_TEF_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Try

            Carrega_Configuracoes_Formulario(Me)

            ' Each model fills cmb_Tipo_Pagamento with entries of the form "NN - description",
            ' where NN is the totalizer index with two digits. The confirm handler later cuts this
            ' prefix back out.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    ImpressoraECF = ImpressoraFiscal.Construir()

                    Dim totalizadores As Pririro.Fiscal.ECF.Informacoes.TotalizadoresNaoSujeitosICMS
                    totalizadores = ImpressoraECF.Informacao.TotalizadoresNaoSujeitosICMS

                    For i As Integer = 0 To totalizadores.Count - 1
                        If totalizadores(i).Descricao.ToUpper.IndexOf("SUPRIMENTO") < 0 And totalizadores(i).Descricao.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(CDbl(totalizadores(i).Indice), "00") & " - " & totalizadores(i).Descricao)
                        End If
                    Next
                Case ModeloImpressora.Daruma
                    ' The Daruma reply is read into a 360-space buffer and split on ";". Each
                    ' entry's position plus one becomes its index, so the first entry is "01".
                    Dim RetornoLeitura As String = Space(360)
                    iRetorno = Daruma_ECF_FrameWork.rLerCNF_ECF_Daruma(RetornoLeitura)

                    Dim VetRetornoLeitura() As String = Split(RetornoLeitura, ";")

                    Dim I As Integer = 0
                    For I = 0 To VetRetornoLeitura.Count - 1
                        If VetRetornoLeitura(I).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And VetRetornoLeitura(I).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(I + 1, "00") & " - " & VetRetornoLeitura(I).ToString)
                        End If
                    Next
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    Dim RetornoLeitura As String = ""
                    Dim Index As Long = 0

                    ' FiscNet totalizers are read one index at a time for indexes 0 through 14,
                    ' which is 15 queries. The parameters are cleared before each call, and an
                    ' empty reply skips that index.
                    Do While Index <= 14
                        Call FiscNet_Limpa_Parametros()
                        Call FiscNet_Obtem_Retornos(RetornoLeitura, "Pagamento Títulos TEF", "LeNaoFiscal", "CodNaoFiscal", Index, 4, True)

                        If Trim(RetornoLeitura) <> "" Then
                            ' The reply is split on "=". Element 1 holds the index with "
                            ' DescricaoNaoFiscal" stripped, and element 2 holds the name with "
                            ' NomeNaoFiscal" stripped.
                            Dim VetorLeitura() As String = Split(RetornoLeitura, "=")

                            If Replace(VetorLeitura(2).ToString, " NomeNaoFiscal", "").ToUpper.IndexOf("SUPRIMENTO") < 0 And VetorLeitura(2).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                                cmb_Tipo_Pagamento.Items.Add(Format(CDbl(Replace(VetorLeitura(1).ToString, " DescricaoNaoFiscal", "")), "00") & " - " & Replace(VetorLeitura(2).ToString, " NomeNaoFiscal", ""))
                            End If
                        End If
                        Index += 1
                    Loop
                Case ModeloImpressora.Epson
                    Dim RetornoLeituraFormas As String = Space(681)

                    iRetorno = EPSON_Obter_Tabela_NaoFiscais(RetornoLeituraFormas)

                    ' For Epson a return of 0 means success; any other value is reported, and the
                    ' load stops before the title search.
                    If iRetorno <> 0 Then
                        Epson_Verifica_iRetorno_Impressora("Pagamento Títulos TEF - EPSON_Obter_Tabela_NaoFiscais")
                        Exit Sub
                    End If

                    Dim Chave As Long = 1
                    Dim RetornoLeitura As String = ""

                    ' The Epson table is read in 17-character slots that begin 34 characters apart
                    ' (1, 35, 69, ...). In each slot the first two characters are the index and
                    ' the rest is the description. Slots past the end of the buffer come back
                    ' empty and are skipped. Only this model also leaves out "FUNDO DE TROCO".
                    For IX As Long = 1 To Len(RetornoLeituraFormas)
                        RetornoLeitura = Trim(Mid(RetornoLeituraFormas, Chave, 17))
                        Chave = Chave + 34

                        If Mid(RetornoLeitura, 3, Len(RetornoLeitura)) <> "" Then
                            If Mid(RetornoLeitura, 3, Len(RetornoLeitura)).ToUpper.IndexOf("SUPRIMENTO") < 0 And Mid(RetornoLeitura, 3, Len(RetornoLeitura)).ToUpper.IndexOf("SANGRIA") < 0 And Mid(RetornoLeitura, 3, Len(RetornoLeitura)).ToUpper.IndexOf("FUNDO DE TROCO") < 0 Then
                                cmb_Tipo_Pagamento.Items.Add(Format(CDbl(Mid(RetornoLeitura, 1, 2)), "00") & " - " & Mid(RetornoLeitura, 3, Len(RetornoLeitura)))
                            End If
                        End If
                    Next
                Case ModeloImpressora.ElginX5
                    Dim RetornoTotalizadores = Space(179)

                    iRetorno = Elgin_VerificaTotalizadoresNaoFiscais(RetornoTotalizadores)

                    ' The Elgin and Sweda calls are treated as successful only when they return 1.
                    ' Their replies are comma-separated, and each index comes from the entry's
                    ' position, as in the Daruma branch.
                    If iRetorno <> 1 Then
                        Elgin_Verifica_iRetorno_Impressora("Pagamento Títulos TEF - Elgin_VerificaTotalizadoresNaoFiscais")
                        Exit Sub
                    End If

                    Dim retornoSplit() As String = Split(RetornoTotalizadores, ",")

                    For I = 0 To retornoSplit.Count - 1
                        If retornoSplit(I).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And retornoSplit(I).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(I + 1, "00") & " - " & retornoSplit(I).ToString)
                        End If
                    Next
                Case ModeloImpressora.Sweda

                    Dim RetornoTotalizadores = Space(179)

                    iRetorno = ECF_VerificaTotalizadoresNaoFiscais(RetornoTotalizadores)

                    If iRetorno <> 1 Then
                        Sweda_Verifica_iRetorno_Impressora("Pagamento Títulos TEF - ECF_VerificaTotalizadoresNaoFiscais")
                        Exit Sub
                    End If

                    Dim retornoSplit() As String = Split(RetornoTotalizadores, ",")

                    For I = 0 To retornoSplit.Count - 1
                        If retornoSplit(I).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And retornoSplit(I).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(I + 1, "00") & " - " & retornoSplit(I).ToString)
                        End If
                    Next

                Case ModeloImpressora.PririroUsb
                    Dim RetornoTotalizadores = Space(600)

                    iRetorno = Pririro_FI_VerificaTotalizadoresNaoFiscaisMFD(RetornoTotalizadores)

                    Dim retornoSplit() As String = Split(RetornoTotalizadores, ",")

                    For I = 0 To retornoSplit.Count - 1
                        If retornoSplit(I).ToString.ToUpper.IndexOf("SUPRIMENTO") < 0 And retornoSplit(I).ToString.ToUpper.IndexOf("SANGRIA") < 0 Then
                            cmb_Tipo_Pagamento.Items.Add(Format(I + 1, "00") & " - " & retornoSplit(I).ToString)
                        End If
                    Next

                Case Else

            End Select

            ' For these model codes an empty totalizer list disposes the form before any title is
            ' searched.
            Select Case Codigo_Modelo_Impressora
                Case 1, 3 To 8, 10
                    If cmb_Tipo_Pagamento.Items.Count <= 0 Then
                        MsgBox("Nenhum Totalizador Configurado Para Recebimento Não Fiscal!" & vbCrLf & vbCrLf & "Verifique Os Totalizadores Não Fiscais Da ECF.", vbExclamation, My.Application.Info.Title)
                        Me.Dispose()
                        Exit Sub
                    End If
                Case Else

            End Select

            'Procuro pelos pagamentos em aberto 
            frm_Nome = Me.Name

            ' The title search form is opened modally. When it returns, lbl_ID and txt_VlPagamento
            ' are checked below.
            Call CentraMDIFilho_Modal(frm_PesqFinanceiro_Baixa_Titulos, 0)

            ' The value is compared with the raw "0" here because Formata_Campos has not yet run
            ' in this handler.
            If Trim(lbl_ID.Text) = "" Or txt_VlPagamento.Text = "0" Then
                MsgBox("Nenhum Título Selecionado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Me.Dispose()
            Else
                Dim VetorTextoID() As String

                VetorTextoID = Split(lbl_ID.Text, "-")

                ' An ID that splits into more than two parts on "-" locks the payment field and
                ' shows the multiple-payment label. For example, "12-13-14" has three parts and is
                ' locked, while "12-1" has two and stays editable.
                If VetorTextoID.Length > 2 Then
                    txt_VlPagamento.Enabled = False
                    lab_VlPagamento.Enabled = False
                    lab_VlPagamento_Multiplo.Visible = True
                Else
                    txt_VlPagamento.Enabled = True
                    lab_VlPagamento.Enabled = True
                    lab_VlPagamento_Multiplo.Visible = False

                End If
                frm_Principal.Carrega_Formas_Pagamento(cmb_FormaPagamento, 1)

                ' These are reset each time the dialog opens, so values from an earlier use cannot
                ' leak out if this one is cancelled.
                Ds_Indice_Totalizador_Nao_Fiscal = ""
                Ds_Forma_Pagamento_Avulso = ""
                Cod_Pagamento_TEF_Avulso = ""
                Cod_Pagamento_TEF_Avulso_NFCe = ""

                If cmb_Tipo_Pagamento.Items.Count > 0 Then
                    cmb_Tipo_Pagamento.SelectedIndex = 0
                End If
                ' The combo is read directly by index 0, so this assumes cmb_Rede has at least one
                ' item; cmb_Tipo_Pagamento is guarded because its list may be empty.
                cmb_Rede.SelectedIndex = 0

                Call Formata_Campos()
                Rede_TEF = ""

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancelar.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmb_Rede_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmb_Rede.KeyPress

        ' Enter moves to the next control and is marked handled, so it does not reach the combo.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub txt_VlPagamento_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlPagamento.GotFocus

        Call ComFocus(txt_VlPagamento, "Valor do Pagamento.", 0)

    End Sub

    Private Sub txt_VlPagamento_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlPagamento.LostFocus

        Call SemFocus(txt_VlPagamento, 1)

    End Sub

    Private Sub txt_VlPagamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlPagamento.KeyPress

        ' Enter sends a Tab without being marked handled. Otherwise only digits, backspace and the
        ' comma decimal separator are accepted.
        If e.KeyChar = Chr(13) Then
            SendKeys.Send("{TAB}")
        Else
            Select Case e.KeyChar
                Case "0" To "9", ControlChars.Back, ","
                    e.Handled = False
                Case Else
                    e.Handled = True
            End Select
        End If

    End Sub

    Private Sub txt_VlPagamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlPagamento.Validating

        ' Reformats all three value fields whenever the payment box is validated, so the saldo and
        ' juros boxes are normalized as well.
        Call Formata_Campos()

    End Sub

    ''' <summary>
    ''' A TEF payment above the amount due (change) passes only when the payment method allows
    ''' change on TEF (X_PERMITIR_TROCO_TEF); otherwise the cashier is warned and False returned.
    ''' </summary>
    Private Function VerificarValorTroco(ByVal Cod_Forma_Pagamento As Integer, ByVal Vl_Pagamento As String, ByVal Vl_Restante As String) As Boolean
        ' When the payment does not exceed the remaining amount there is no change, so no
        ' payment-method lookup is made.
        If CDbl(Vl_Pagamento) <= CDbl(Vl_Restante) Then Return True
        If New FormaDePagamento(Cod_Forma_Pagamento).X_Permitir_Troco_Tef Then Return True
        MsgBox("Forma de Pagamento não Permite Troco. O Valor do Pagamento não pode ser Maior que o Valor Restante.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Return False
    End Function

End Class
