Partial Public Class frm_Principal

    ''' <summary>
    ''' Brings back the sale still open at this till after the program or the printer was
    ''' restarted: st_PDV, when not set yet, becomes this printer's last sale still open (status 1),
    ''' with its discount and surcharge as the opening (Abrir_Cupom_Global) would have set them, the
    ''' item grid is read again from TBL_PDV_ITENS and the totals are recalculated, so the sale goes
    ''' on where it stopped. With no open sale nothing is loaded.
    ''' </summary>
    Public Sub Montar_Itens_Perdidos_Global()
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then
                Dim Aberta As Object = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(
                    "SELECT TOP 1 CD_PDV, ISNULL(VL_DESCONTO, 0) AS VL_DESCONTO, ISNULL(VL_ACRESCIMO, 0) AS VL_ACRESCIMO FROM DBO.TBL_PDV WHERE CD_STATUS = 1 AND CD_IMPRESSORA = ? ORDER BY CD_PDV DESC", CLng(Cd_Impressora))
                If Aberta Is Nothing Then Exit Sub
                st_PDV.Text = CStr(Aberta.CD_PDV)
                Variaveis.Vl_Desconto = CStr(Aberta.VL_DESCONTO)
                Variaveis.Vl_Acrescimo = CStr(Aberta.VL_ACRESCIMO)
                ' An NFC-e, SAT or MF-e till knows its sale is open by this flag (Get_Cupom_Aberto).
                If Funcoes.Contains(Codigo_Modelo_Impressora, ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe) Then X_Cupom_Aberto_NFCE_SAT = True
            End If

            st_Status.Text = "Aguarde... Carregando Itens do Cupom em Aberto."
            Application.DoEvents()

            Carrega_Grid()
            If dgv_Produtos.RowCount > 0 Then
                Atualiza_SubTotal()
                lbl_Produto.Text = CStr(dgv_Produtos.Rows(dgv_Produtos.RowCount - 1).Cells("DS_MATERIAL").Value)
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshot of the till screen's fields for the change log of the sale (TBL_PDV) that
    ''' Grava_Vetor_Dados_Tela writes; Ds_Metodo is the routine that changed the sale.
    ''' </summary>
    Private Function CarregaVetorDadosTela(ByVal Ds_Metodo As String) As String()
        st_Status.Text = "Aguarde... Carregando Dados da Tela - " & Ds_Metodo
        Return Carrega_Vetor_Dados_Tela(Me)
    End Function

    ''' <summary>
    ''' The first snapshot of a sale: the same fields with no values, so the first change is
    ''' logged against blanks.
    ''' </summary>
    Private Function CarregaVetorDadosTelaDefault() As String()
        Dim Vetor() As String = Carrega_Vetor_Dados_Tela(Me)
        For i As Integer = 0 To Vetor.Length - 1
            If Vetor(i) <> Nothing Then Vetor(i) = "Separa_Nome_Campo" & Split(Vetor(i), "Separa_Nome_Campo")(1)
        Next
        Return Vetor
    End Function

    ''' <summary>
    ''' A message of the till: Tipo 1 information, 2 warning, 3 error.
    ''' </summary>
    Private Sub Mensagem_Padrao(ByVal Mensagem As String, ByVal Tipo As Integer)
        lbl_Produto.Text = Mensagem
        MsgBox(Mensagem, Choose(Math.Min(Math.Max(Tipo, 1), 3), MsgBoxStyle.Information, MsgBoxStyle.Exclamation, MsgBoxStyle.Critical), My.Application.Info.Title)
    End Sub


    ''' <summary>
    ''' One payment of the receipt being closed: the payment method (the code before " - " in
    ''' cmb_FormaPagamento), its name on the fiscal printer and the amount paid with it.
    ''' </summary>
    Private Class Pagamentos_Terminar_Venda
        Public Cd_Forma_Pagamento As Integer
        Public Ds_Forma_Pagamento_ECF As String
        Public Vl_Pagamento As Double
    End Class

    ''' <summary>
    ''' Sells the item in the entry boxes (txt_Codigo_Barra, txt_NrQuantidade, txt_VlUnitario) on
    ''' the open sale st_PDV: the product is found by the caption of lbl_Codigo_Pesquisa, a price
    ''' left empty (or X_Preco_Bloqueado) takes the product's sale price, the item goes to the
    ''' fiscal printer (model 1, or model 10 through its DLL) and to TBL_PDV_ITENS, and the grid and subtotal are reloaded.
    ''' X_Preco_Digitado comes from Enter in the price box; Vl_Desconto_Item is taken off the line;
    ''' X_Item_Servico looks the code up as a product code; Ds_Complemento is added to the name.
    ''' </summary>
    Public Sub Vender_Item_Global(ByVal X_Cancelar_Pre_Venda As Boolean, ByVal X_Preco_Bloqueado As Boolean, ByVal X_Preco_Digitado As Boolean,
                                  ByVal Vl_Desconto_Item As Double, ByVal X_Item_Servico As Boolean, ByVal Ds_Complemento As String)
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub
            If txt_Codigo_Barra.Text.Trim = String.Empty Then Exit Sub

            st_Status.Text = "Aguarde... Vendendo Item."
            Application.DoEvents()

            Dim Ds_Campo As String = If(lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO" OrElse X_Item_Servico, "CAST(CD_MATERIAL AS VARCHAR)", "CD_CODBARRA")
            Dim Produto As Object = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(
                "SELECT CD_MATERIAL, DS_MATERIAL, NR_SITTRIBUTARIA_ECF, AL_ICMS_DENTRO_UF, AL_ISS, VL_VENDA, X_SERVICO, " &
                "(SELECT U.DS_ABREVIATURA FROM DBO.TBL_MATERIAIS_UNIDADE U WHERE U.CD_UNIDADE = M.CD_UNIDADE) AS DS_ABREVIATURA FROM DBO.TBL_MATERIAIS M WHERE " & Ds_Campo & " = ?", txt_Codigo_Barra.Text.Trim)

            If Produto Is Nothing Then
                If Not X_Cancelar_Pre_Venda Then MsgBox("PRODUTO NÃO ENCONTRADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_Codigo_Barra.SelectAll()
                st_Status.Text = "Pronto."
                Exit Sub
            End If

            Dim Nr_Quantidade As Double = If(IsNumeric(txt_NrQuantidade.Text) AndAlso CDbl(txt_NrQuantidade.Text) > 0, CDbl(txt_NrQuantidade.Text), 1)
            Dim Vl_Unitario As Double = If(Not X_Preco_Bloqueado AndAlso IsNumeric(txt_VlUnitario.Text) AndAlso CDbl(txt_VlUnitario.Text) > 0, CDbl(txt_VlUnitario.Text), Valor_Campo(Produto.VL_VENDA))
            If X_Preco_Digitado AndAlso Vl_Unitario <= 0 Then
                MsgBox("VALOR UNITÁRIO INVÁLIDO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim Vl_Total As Double = CDbl(Set_Total_Item(CStr(Nr_Quantidade), CStr(Vl_Unitario)))
            Dim X_Servico As Boolean = X_Item_Servico OrElse Valor_Campo(Produto.X_SERVICO) <> 0
            Dim Ds_Material As String = CStr(Produto.DS_MATERIAL) & If(Ds_Complemento = String.Empty, "", " " & Ds_Complemento)
            Dim Nr_Sittributaria As String = If(IsDBNull(Produto.NR_SITTRIBUTARIA_ECF), "", Produto.NR_SITTRIBUTARIA_ECF & "")

            Nr_Item = retornarValorConsulta(Of Integer)("SELECT COALESCE(MAX(CD_ITEM), 0) FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & CLng(st_PDV.Text), 0, False) + 1

            ' The printer takes substitution, exemption and non-incidence as FF, II and NN, and a
            ' taxed item by its ICMS rate (1800 for 18,00 %).
            Dim Aliquota_ECF As String = If(Nr_Sittributaria.Length = 1 AndAlso "FIN".Contains(Nr_Sittributaria), Nr_Sittributaria & Nr_Sittributaria,
                                            Format(Valor_Campo(Produto.AL_ICMS_DENTRO_UF) * 100, "0000"))
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_VendeItem(CStr(Produto.CD_MATERIAL), Ds_Material, Aliquota_ECF, "F", Format(Nr_Quantidade, "0.000"), 2, Format(Vl_Unitario, "0.00"), "$", Format(Vl_Desconto_Item, "0.00"))
                If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Vender Item - Pririro_FI_VendeItem", True)
            End If
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Pririro Then
                Variaveis.ImpressoraECF.Cupom.Vender(CStr(Produto.CD_MATERIAL), Ds_Material, Aliquota_ECF, Pririro.Fiscal.ECF.TipoQuantidade.Fracionaria, CDec(Nr_Quantidade), 2, CDec(Vl_Unitario), Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Valor, CDec(Vl_Desconto_Item))
            End If

            ' The item's nature of operation (company, product, subgroup, then branch), which an other
            ' note referencing the receipt takes for its item, and that nature's CFOP for the till
            ' (5.405 for goods under substitution); the item is sold in its product's unit.
            Dim Cd_CME As String = "0", Ds_CME As String = ""
            Busca_Natureza(CStr(Produto.CD_MATERIAL), Cd_CME, Ds_CME, False)
            Dim Ds_CFOP As String = retornarValorConsulta(Of String)("SELECT CD_CFOP_ECF FROM DBO.TBL_CME WHERE CD_CME = " & CLng(Val(Cd_CME)), Nothing, False)
            Dim Ds_Unidade As String = Trim(Produto.DS_ABREVIATURA & "")
            TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                "INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_SITTRIBUTARIA_ECF, AL_ICMS, AL_ISS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, VL_DESCONTO_RATEADO, VL_ACRESCIMO_ITEM, VL_ACRESCIMO_RATEADO, X_CANCELADO, X_PROMOCAO, X_SERVICO, CD_USUARIO, CD_USUARIOAT, DT_CADASTRO, DT_ATUALIZACAO, CD_CME, DS_CME, DS_CFOP) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, 0, 0, FALSE, ?, ?, ?, ?, GETDATE(), GETDATE(), NULLIF(?, 0), ?, NULLIF(?, ''))",
                CInt(st_PDV.Text), Nr_Item, CLng(Produto.CD_MATERIAL), Ds_Material, If(Ds_Unidade = "", "UN", Ds_Unidade), Nr_Sittributaria,
                CDec(Valor_Campo(Produto.AL_ICMS_DENTRO_UF)), CDec(Valor_Campo(Produto.AL_ISS)),
                CDec(Nr_Quantidade), CDec(Vl_Unitario), CDec(Vl_Total), CDec(Vl_Desconto_Item), If(Vl_Total > 0, CDec(Vl_Desconto_Item / Vl_Total * 100), 0D),
                X_Produto_Promocao, X_Servico, CInt(Variaveis.Codigo_Usuario), CInt(Variaveis.Codigo_Usuario), CInt(Cd_CME), Ds_CME, Trim(Ds_CFOP & ""))

            GravarMD5("CD_PDV = " & CLng(st_PDV.Text) & " AND CD_ITEM = " & Nr_Item, "TBL_PDV_ITENS", "")
            ' The open receipt keeps its running total, on which frm_Descontos bases a total discount.
            TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                "UPDATE DBO.TBL_PDV SET VL_TOTAL_CUPOM = (SELECT SUM(VL_TOTAL) FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ? AND X_CANCELADO = 0) WHERE CD_PDV = ?",
                CInt(st_PDV.Text), CInt(st_PDV.Text))

            Carrega_Grid()
            Atualiza_SubTotal()

            lbl_Produto.Text = Ds_Material
            txt_Codigo_Barra.Text = String.Empty
            txt_NrQuantidade.Text = "1"
            txt_VlUnitario.Text = String.Empty
            X_Produto_Promocao = False
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>A numeric column of a query row; NULL reads as 0.</summary>
    Private Shared Function Valor_Campo(ByVal Valor As Object) As Double
        If Valor Is Nothing OrElse IsDBNull(Valor) Then Return 0
        If TypeOf Valor Is Boolean Then Return If(CBool(Valor), 1, 0)
        Return CDbl(Valor)
    End Function

    ''' <summary>
    ''' Takes the amount in txt_VlPagar with the method in cmb_FormaPagamento as one payment of the
    ''' receipt. With X_Pagar_Total (closing a receipt only to cancel it) the whole balance is paid
    ''' at once. Once the payments reach the total, the change is shown and, once the printer closed
    ''' the receipt, the payments are written to TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS, the sale is
    ''' finished (CD_STATUS 2) and the till is set for the next sale. X_Adiantamento marks a payment
    ''' made from the customer's advance.
    ''' </summary>
    Public Sub Terminar_Venda_Global(ByVal X_Pagar_Total As Boolean, ByVal X_Adiantamento As Boolean)
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub

            ' The total to pay: the items less the sale's discounts, plus its surcharges and freight.
            Dim Vl_Total_Venda As Double = CalcularTotalCupom(False)
            Dim Vl_Pago As Double = Pagamentos_Cupom.Sum(Function(p) p.Vl_Pagamento)
            Dim Vl_Pagamento As Double = If(X_Pagar_Total, Vl_Total_Venda - Vl_Pago, If(IsNumeric(txt_VlPagar.Text), CDbl(txt_VlPagar.Text), 0))
            If Vl_Pagamento <= 0 AndAlso Vl_Total_Venda - Vl_Pago > 0 Then
                txt_VlPagar.Enabled = True
                Exit Sub
            End If

            Dim Ds_Forma As String() = Split(cmb_FormaPagamento.Text, " - ", 2)
            Dim Pagamento As New Pagamentos_Terminar_Venda With {
                .Cd_Forma_Pagamento = CInt(Val(Ds_Forma(0))),
                .Ds_Forma_Pagamento_ECF = If(Ds_Forma.Length > 1, Ds_Forma(1).Trim, cmb_FormaPagamento.Text),
                .Vl_Pagamento = Vl_Pagamento}

            ' A form that details its instalments at the sale's close opens their window, as the panel's
            ' button does, while the sale has none: the window details the part paid in this form (the
            ' sale's total it reads from lbl_VlTotal_Venda, meanwhile). Closed without instalments, the
            ' payment is not taken.
            If Not X_Pagar_Total AndAlso Get_Forma_Pagamento_Parcelas(cmb_FormaPagamento.Text) AndAlso Not Get_Parcela_Forma_Pagto_PDV(st_PDV.Text) Then
                Dim Ds_Total_Venda As String = lbl_VlTotal_Venda.Text
                lbl_VlTotal_Venda.Text = Format(Math.Min(Vl_Pagamento, Vl_Total_Venda - Vl_Pago), "#,##0.00")
                btn_Forma_Pagamento_Parcelas_Click(btn_Forma_Pagamento_Parcelas, EventArgs.Empty)
                lbl_VlTotal_Venda.Text = Ds_Total_Venda
                If Not Get_Parcela_Forma_Pagto_PDV(st_PDV.Text) Then
                    txt_VlPagar.Enabled = True
                    st_Status.Text = "Pronto."
                    Exit Sub
                End If
            End If

            ' A card payment (a method with X_TEF) counts only once the TEF approved it: a refused
            ' transaction leaves the amount payable.
            If Not X_Pagar_Total AndAlso Pesquisa_Cartao(cmb_FormaPagamento.Text) Then
                If Not Verifica_Configuracoes_TEF(CStr(Pagamento.Cd_Forma_Pagamento)) OrElse Not Pagar_Cartao_TEF(Pagamento, Vl_Total_Venda) Then
                    txt_VlPagar.Enabled = True
                    st_Status.Text = "Pronto."
                    Exit Sub
                End If
            End If

            st_Status.Text = "Aguarde... Registrando Pagamento."
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Pririro Then
                ' The printer takes payments once the receipt is subtotalled, with the sale's
                ' discount or surcharge (Ctrl+F4), and totalled.
                With Variaveis.ImpressoraECF.Cupom
                    If Not .Status.SubTotalizado Then .SubTotalizar()
                    If Not .Status.Totalizado Then
                        If IsNumeric(Variaveis.Vl_Desconto) AndAlso CDec(Variaveis.Vl_Desconto) > 0 Then .DescontarSubTotal(Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Valor, CDec(Variaveis.Vl_Desconto))
                        If IsNumeric(Variaveis.Vl_Acrescimo) AndAlso CDec(Variaveis.Vl_Acrescimo) > 0 Then .AcrescerSubTotal(Pririro.Fiscal.ECF.TipoAcrescimoDesconto.Valor, CDec(Variaveis.Vl_Acrescimo))
                        .Totalizar()
                    End If
                    .EfetuarPagamento(Pagamento.Ds_Forma_Pagamento_ECF, CDec(Vl_Pagamento))
                End With
            ElseIf Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                ' The first payment starts the closing, with the sale's discount or else its surcharge;
                ' once started the receipt stays totalled (Nr_Pagamento_Utilizados), its payment taken or not.
                Variaveis.iRetorno = 1
                If Nr_Pagamento_Utilizados = 0 Then Variaveis.iRetorno = Pririro_ECF.Pririro_FI_IniciaFechamentoCupom(If(IsNumeric(Variaveis.Vl_Desconto) AndAlso CDbl(Variaveis.Vl_Desconto) > 0, "D", "A"), "$", Format(If(IsNumeric(Variaveis.Vl_Desconto) AndAlso CDbl(Variaveis.Vl_Desconto) > 0, CDbl(Variaveis.Vl_Desconto), If(IsNumeric(Variaveis.Vl_Acrescimo), CDbl(Variaveis.Vl_Acrescimo), 0)), "0.00"))
                If Variaveis.iRetorno = 1 Then Nr_Pagamento_Utilizados = Math.Max(Nr_Pagamento_Utilizados, 1)
                If Variaveis.iRetorno = 1 Then Variaveis.iRetorno = Pririro_ECF.Pririro_FI_EfetuaFormaPagamento(Pagamento.Ds_Forma_Pagamento_ECF, Format(Vl_Pagamento, "0.00"))
                If Variaveis.iRetorno <> 1 Then
                    ' Refused by the printer, with its message: the payment is not counted (nor the
                    ' instalments detailed for it, which free the form box as their emptied window
                    ' does) and the receipt stays payable.
                    Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pagamento - Pririro_FI_EfetuaFormaPagamento", True)
                    If Get_Forma_Pagamento_Parcelas(cmb_FormaPagamento.Text) Then
                        TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("DELETE FROM DBO.TBL_PDV_PARCELAS WHERE CD_PDV = ?", CInt(st_PDV.Text))
                        cmb_FormaPagamento.Enabled = True
                        st_Parcelas_PDV.Text = ""
                    End If
                    txt_VlPagar.Enabled = True
                    st_Status.Text = "Pronto."
                    Exit Sub
                End If
            End If

            Pagamentos_Cupom.Add(Pagamento)
            Nr_Pagamento_Utilizados = Pagamentos_Cupom.Count
            Vl_Pago += Vl_Pagamento
            Vl_Pago_Financeiro = CStr(Vl_Pago)

            If Vl_Pago < Vl_Total_Venda Then
                ' Part of the total is still open: the next payment is asked for.
                txt_VlPagar.Text = Format(Vl_Total_Venda - Vl_Pago, "#,##0.00")
                txt_VlPagar.Enabled = True
                st_Status.Text = "Pronto."
                Exit Sub
            End If

            Dim Vl_Troco As Double = Vl_Pago - Vl_Total_Venda
            lbl_Troco.Text = Format(Vl_Troco, "#,##0.00")

            ' The CPF/CNPJ the customer gave (Shift+I, or as the receipt opened) stays on the receipt,
            ' with the name and address typed with it.
            Dim Ds_CpfCnpj As String = If(Informou_Nr_CNPJ_Termina_Venda_Cupom <> "", Informou_Nr_CNPJ_Termina_Venda_Cupom, Informou_Nr_CNPJ_Inicio_Venda_Cupom)
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Pririro Then
                ' One given once the receipt was open is printed with the closing's message; one
                ' given as it opened went to the printer with the opening.
                Dim Cliente_ECF As Pririro.Fiscal.ECF.Cliente = Variaveis.ImpressoraECF.Cupom.Cliente
                If Ds_CpfCnpj <> "" AndAlso (Cliente_ECF Is Nothing OrElse Cliente_ECF.CpfCgc = "") Then
                    Variaveis.ImpressoraECF.Cupom.Fechar(Pagamento.Ds_Forma_Pagamento_ECF, "CPF/CNPJ CONSUMIDOR: " & Ds_CpfCnpj)
                Else
                    Variaveis.ImpressoraECF.Cupom.Fechar()
                End If
            ElseIf Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then
                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_TerminaFechamentoCupom(If(Ds_CpfCnpj <> "", "CPF/CNPJ CONSUMIDOR: " & Ds_CpfCnpj, ""))
                If Variaveis.iRetorno <> 1 Then
                    ' Refused by the printer, with its message: the receipt stays open and payable.
                    Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Fechar Cupom - Pririro_FI_TerminaFechamentoCupom", True)
                    txt_VlPagar.Enabled = True
                    st_Status.Text = "Pronto."
                    Exit Sub
                End If
            End If
            ' The customer of the closing panel is the sale's, and so its title's.
            If IsNumeric(txt_Cliente.Text) Then TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("UPDATE DBO.TBL_PDV SET CD_CLIENTE = ? WHERE CD_PDV = ?", CInt(txt_Cliente.Text), CInt(st_PDV.Text))
            For Each Item In Pagamentos_Cupom
                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                    "INSERT INTO DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS (CD_PDV, CD_FORMA_PAGAMENTO, VL_PAGAMENTO, VL_TROCO) VALUES (?, ?, ?, ?)",
                    CInt(st_PDV.Text), Item.Cd_Forma_Pagamento, CDec(Item.Vl_Pagamento), If(Item Is Pagamento, CDec(Vl_Troco), 0D))
            Next
            TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                "UPDATE DBO.TBL_PDV SET CD_STATUS = 2, CD_FORMA_PAGAMENTO = ?, VL_TOTAL_CUPOM = ?, VL_TROCO = ?, NR_ITENS = (SELECT COUNT(*) FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ? AND X_CANCELADO = 0), CD_USUARIOAT = ?, DT_ATUALIZACAO = GETDATE() WHERE CD_PDV = ?",
                Pagamentos_Cupom(0).Cd_Forma_Pagamento, CDec(Vl_Total_Venda), CDec(Vl_Troco), CInt(st_PDV.Text), CInt(Variaveis.Codigo_Usuario), CInt(st_PDV.Text))
            If Ds_CpfCnpj <> "" Then
                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                    "UPDATE DBO.TBL_PDV SET NR_CPFCNPJ = ?, X_INFORMOU_CPFCNPJ_CUPOM = 1, DS_ENTIDADE_PDV = ?, DS_ENDERECO_ENTIDADE_PDV = ? WHERE CD_PDV = ?",
                    Ds_CpfCnpj, nomeClienteCpf & "", enderecoClienteCpf & "", CInt(st_PDV.Text))
            End If
            ' The receipt's discount and surcharge spread over its items, and its taxes, as the document issued from it reads them.
            CalcularImpostos()
            ' The receipt's items leave the branch's stock, as cancelling one gives it back.
            Atualizar_Estoque()

            Call GravarMD5CupomFiscal()
            ' The printer's grand total after the receipt into ConfigECF.txt, as Cancelar_Cupom_Global
            ' keeps it, so that the next start finds the printer's.
            If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb}) Then Atualiza_Configuracao_ECF()
            ' The NFC-e/SAT receipt is no longer open: the window may close again.
            Variaveis.X_Cupom_Aberto_NFCE_SAT = False

            ' On an NFC-e till the note of the sale takes the next number of the till's series and is
            ' issued now: sent to SEFAZ or kept in contingency; on a SAT till the CF-e goes to the SAT
            ' device through frm_SATCFe_Transmitir.
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce AndAlso Documento_NotaFiscal_Numero_NFCe_SAT_CFe() = 1 Then TransmitirNfceAutomaticamente()
            If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Then
                Variaveis.frm_Nome = Me.Name & "_Transmitir"
                Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)
            End If

            If X_Adiantamento Then _pagoComAdiantamento = False
            Pagamentos_Cupom.Clear()
            Nr_Pagamento_Utilizados = 0
            Vl_Pago_Financeiro = "0"

            Montar_Caixa_Aberto_Global(True)
            ' The DAV or DAV-OS sold, marked so on its import, is done with: the next import brings only its own document.
            Cd_DAV = 0
            Cd_DAV_OS = 0
            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the card payment Pagamento of the receipt (Vl_Total_Venda in all) through the TEF the
    ''' licence grants: dedicated (CliSiTef, frm_TEF_Dedicado) or dial-up (frm_TEF_Discado chooses the
    ''' network, PririroFiscal's TEF sends the request). True once the transaction was approved.
    ''' </summary>
    Private Function Pagar_Cartao_TEF(ByVal Pagamento As Pagamentos_Terminar_Venda, ByVal Vl_Total_Venda As Double) As Boolean
        If CStr(X_TEF_Dedicado) = "True" Then
            TefDedicado = New TEF_Dedicado(ImpressoraECF, CInt(st_PDV.Text), False)
            TefDedicado.Funcao = pdv_Transacao_Atual.Pagamento
            TefDedicado.Valor = Format(Pagamento.Vl_Pagamento, "#,##0.00")
            TefDedicado.Valor_Total_Cupom = Format(Vl_Total_Venda, "#,##0.00")
            TefDedicado.Ds_Forma_Pagamento = Pagamento.Ds_Forma_Pagamento_ECF
            TefDedicado.Cod_Forma_Pagamento = CStr(Pagamento.Cd_Forma_Pagamento)
            Centra_Pesquisa_Sem_Maximizar(frm_TEF_Dedicado)
            If TefDedicado.X_Transacao_Efetivada Then Return True
            MsgBox("OPERAÇÃO NÃO FOI REALIZADA! (TEF: " & TefDedicado.Cod_Retorno_Sitef & ")", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Return False
        ElseIf CStr(X_TEF) = "True" Then
            Centra_Pesquisa_Sem_Maximizar(frm_TEF_Discado)
            If Rede_TEF = "" Then Return False
            ' Each network's manager reads its own folders, as Recebimento_Avulso_TEF sets them.
            Select Case Rede_TEF
                Case "HCARD", "HIPERCARD"
                    ImpressoraECF.TEF.PathSolicitacao = "C:\HiperTEF\req"
                    ImpressoraECF.TEF.PathResposta = "C:\HiperTEF\resp"
                Case "TECBAN", "BANRISUL"
                    ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                    ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"
                Case Else
                    ImpressoraECF.TEF.PathSolicitacao = "C:\TEF_DIAL\REQ"
                    ImpressoraECF.TEF.PathResposta = "C:\TEF_DIAL\RESP"
            End Select
            ImpressoraECF.TEF.TravarTeclado(True)
            Dim X_Gerenciador_Ativo As Boolean = ImpressoraECF.TEF.GerenciadorAtivo()
            ImpressoraECF.TEF.TravarTeclado(False)
            If Not X_Gerenciador_Ativo Then
                MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, My.Application.Info.Title)
                Return False
            End If
            Dim Resposta As Pririro.Fiscal.TEF.Transacao = ImpressoraECF.TEF.EnviarSolicitacao(
                ImpressoraECF.TEF.CriarSolicitacaoCartao(Pagamento.Ds_Forma_Pagamento_ECF, CDec(Pagamento.Vl_Pagamento), CInt(st_PDV.Text)))
            If Resposta.Status = "0" Then Return True
            MsgBox(Resposta.TextoOperador.ToUpper(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Return False
        End If
        MsgBox("MÓDULO TEF NÃO LIBERADO NA LICENÇA DO SISTEMA." & vbCrLf & "CONTATE O ADMINISTRADOR DO SISTEMA.", vbExclamation + vbOKOnly, My.Application.Info.Title)
        Return False
    End Function

    ''' <summary>
    ''' Applies the quantity discount (TBL_MATERIAIS_DESCONTO_QUANTIDADE) to every item of the
    ''' sale that is not cancelled: an item whose quantity falls in a range of its product gets that
    ''' percentage as its discount, others of a product with ranges get none; an item of a product
    ''' without ranges keeps the discount given to it. Items sold on promotion keep their price. The total given
    ''' goes to valorDescontoItemQuantidade and each item's part to listaProdutosDescontoDicionario.
    ''' </summary>
    Private Sub RecalcularDescontosQuantidade()
        valorDescontoItemQuantidade = 0
        listaProdutosDescontoDicionario.Clear()
        For Each Linha As DataGridViewRow In dgv_Produtos.Rows
            If CStr(Linha.Cells("X_CANCELADO").Value) <> "NÃO" OrElse Valor_Campo(Linha.Cells("X_PROMOCAO").Value) <> 0 Then Continue For
            ' A product with no quantity bands keeps the discount the operator gave its item.
            If retornarValorConsulta(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_MATERIAIS_DESCONTO_QUANTIDADE WHERE CD_MATERIAL = " & CLng(Linha.Cells("CD_MATERIAL").Value), 0, False) = 0 Then Continue For
            Dim Pr_Desconto As Double = retornarValorConsulta(Of Double)(
                "SELECT PR_DESCONTO FROM DBO.TBL_MATERIAIS_DESCONTO_QUANTIDADE WHERE CD_MATERIAL = " & CLng(Linha.Cells("CD_MATERIAL").Value) &
                " AND " & Replace(CDbl(Linha.Cells("NR_QUANTIDADE").Value), ",", ".") & " BETWEEN NR_QUANTIDADE AND NR_QUANTIDADE_FINAL", 0, False)
            Dim Vl_Desconto_Item As Double = Math.Round(CDbl(Linha.Cells("VL_TOTAL_ITEM").Value) * Pr_Desconto / 100, 2)
            TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(
                "UPDATE DBO.TBL_PDV_ITENS SET VL_DESCONTO_ITEM = ?, PR_DESCONTO = ? WHERE CD_PDV = ? AND CD_ITEM = ?",
                CDec(Vl_Desconto_Item), CDec(Pr_Desconto), CInt(st_PDV.Text), CInt(Linha.Cells("CD_ITEM").Value))
            If Vl_Desconto_Item > 0 Then
                listaProdutosDescontoDicionario(CInt(Linha.Cells("CD_ITEM").Value)) = Vl_Desconto_Item
                valorDescontoItemQuantidade += Vl_Desconto_Item
            End If
        Next
        Carrega_Grid()
        Atualiza_SubTotal()
    End Sub

    ''' <summary>
    ''' Lists in listaProdutosDescontoQuantidade the items on promotion (X_PROMOCAO) whose quantity
    ''' lies outside every quantity-discount range of their product, so that the operator is asked
    ''' before the sale is closed with them.
    ''' </summary>
    Private Sub RecalcularProdutosPromocaoQuantidade()
        listaProdutosDescontoQuantidade.Clear()
        For Each Linha As DataGridViewRow In dgv_Produtos.Rows
            If CStr(Linha.Cells("X_CANCELADO").Value) <> "NÃO" OrElse Valor_Campo(Linha.Cells("X_PROMOCAO").Value) = 0 Then Continue For
            Dim Cd_Material As Long = CLng(Linha.Cells("CD_MATERIAL").Value)
            Dim Nr_Faixas As Integer = retornarValorConsulta(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_MATERIAIS_DESCONTO_QUANTIDADE WHERE CD_MATERIAL = " & Cd_Material, 0, False)
            Dim Nr_Na_Faixa As Integer = retornarValorConsulta(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_MATERIAIS_DESCONTO_QUANTIDADE WHERE CD_MATERIAL = " & Cd_Material &
                " AND " & Replace(CDbl(Linha.Cells("NR_QUANTIDADE").Value), ",", ".") & " BETWEEN NR_QUANTIDADE AND NR_QUANTIDADE_FINAL", 0, False)
            If Nr_Faixas > 0 AndAlso Nr_Na_Faixa = 0 Then
                listaProdutosDescontoQuantidade.AppendLine(Cd_Material & " - " & CStr(Linha.Cells("DS_MATERIAL").Value))
            End If
        Next
    End Sub

    ''' <summary>
    ''' After a DAV or pre-sale was imported: with items on the receipt the sale goes on to its
    ''' closing, otherwise the till is reset for a new sale.
    ''' </summary>
    Private Sub FechamentoImportacao()
        If dgv_Produtos.RowCount > 0 AndAlso IsNumeric(lbl_VlSubTotal_Venda.Text) AndAlso CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
            Iniciar_Fechamento_Global()
        Else
            Montar_Caixa_Aberto_Global()
        End If
    End Sub

    ''' <summary>
    ''' The caption of the code box follows the product search set for this till
    ''' (Variaveis.Ds_Pesquisa_Produto), as frm_PesqMateriais does.
    ''' </summary>
    Private Sub DefinirLabelPesquisa()
        Select Case Variaveis.Ds_Pesquisa_Produto
            Case "2"
                lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"
            Case "3"
                lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA"
            Case "4"
                lbl_Codigo_Pesquisa.Text = "CÓDIGO MÚLTIPLO"
            Case Else
                lbl_Codigo_Pesquisa.Text = "CÓDIGO BARRAS"
        End Select
    End Sub

    ''' <summary>
    ''' Sells the items of the DAV Cd_DAV (TBL_ORCAMENTOS_ITENS) on the open receipt, as
    ''' Localiza_Pre_Venda does for a pre-sale, with each item's discount and cancellation.
    ''' </summary>
    Private Sub LocalizarDav(ByVal X_Cancelar_Pre_Venda As Boolean)
        Try
            If Cd_DAV <= 0 Then Exit Sub
            st_Status.Text = "Aguarde... Pesquisando Itens Do DAV."
            Dim Itens As List(Of Object) = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(
                "SELECT CD_ITEM, CD_MATERIAL, NR_QUANTIDADE, VL_UNITARIO, VL_DESCONTO, X_CANCELADO, CD_LOTE FROM DBO.TBL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = ? ORDER BY CD_ITEM", CLng(Cd_DAV))
            Dim Contador As Integer = 1
            For Each Item As Object In Itens
                lbl_Codigo_Pesquisa.Text = "CÓDIGO PRODUTO"
                txt_Codigo_Barra.Text = CStr(Item.CD_MATERIAL)
                txt_NrQuantidade.Text = CStr(Item.NR_QUANTIDADE)
                txt_VlUnitario.Text = CStr(Item.VL_UNITARIO)
                Vender_Item_Global(X_Cancelar_Pre_Venda, False, False, Valor_Campo(Item.VL_DESCONTO), False, "")
                ' The item keeps the lot chosen in the quote's item, whose stock the receipt's close and cancellations recalculate.
                If IsNumeric(Item.CD_LOTE) Then TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando("UPDATE DBO.TBL_PDV_ITENS SET CD_LOTE = ? WHERE CD_PDV = ? AND CD_ITEM = ?", CInt(Item.CD_LOTE), CInt(st_PDV.Text), Nr_Item)
                If Valor_Campo(Item.X_CANCELADO) <> 0 Then Cancelar_Item_Importado(CStr(Contador))
                Contador += 1
            Next
            DefinirLabelPesquisa()
            Carrega_Grid()
            Atualiza_SubTotal()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the integrity hash of the sale just closed or cancelled and of its items.
    ''' </summary>
    Private Sub GravarMD5CupomFiscal()
        If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub
        GravarMD5("CD_PDV = " & CLng(st_PDV.Text), "TBL_PDV", "")
        GravarMD5("CD_PDV = " & CLng(st_PDV.Text), "TBL_PDV_ITENS", "")
    End Sub

    ''' <summary>
    ''' Saves the receipt st_PDV, header and items, as an XML file under the program folder
    ''' (XML_CUPOM\CUPOM_{CD_PDV}.xml); X_Cancelado marks a cancelled receipt.
    ''' </summary>
    Private Sub Gera_XML_Cupom_StandAlone(ByVal X_Cancelado As Boolean)
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub
            Dim Linha_Xml = Function(Nome As String, Linha As IDictionary(Of String, Object)) _
                New XElement(Nome, Linha.Select(Function(c) New XElement(c.Key.ToUpper, If(c.Value Is Nothing OrElse IsDBNull(c.Value), "", c.Value.ToString))))
            Dim Cabecalho = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT * FROM DBO.TBL_PDV WHERE CD_PDV = ?", CInt(st_PDV.Text))
            Dim Itens = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT * FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = ? ORDER BY CD_ITEM", CInt(st_PDV.Text))
            Dim Xml As New XElement("CUPOM", New XAttribute("CANCELADO", X_Cancelado),
                                    Cabecalho.Select(Function(l) Linha_Xml("TBL_PDV", DirectCast(l, IDictionary(Of String, Object)))),
                                    Itens.Select(Function(l) Linha_Xml("TBL_PDV_ITENS", DirectCast(l, IDictionary(Of String, Object)))))
            Dim Ds_Pasta As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "XML_CUPOM")
            IO.Directory.CreateDirectory(Ds_Pasta)
            Xml.Save(IO.Path.Combine(Ds_Pasta, "CUPOM_" & CLng(st_PDV.Text) & If(X_Cancelado, "_CANCELADO", "") & ".xml"))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The payment of valorPagar with the method in use, for the Stone POS integration.
    ''' </summary>
    Private Function PopularPdvFormasPagamentoMultiplas(ByVal valorPagar As Decimal) As Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas
        Return New Mivorio.Empresarial.Entities.PDV.PdvFormasPagamentoMultiplas With {
            .CodigoPdv = CInt(Val(st_PDV.Text)),
            .CodigoFormaPagamento = CInt(Val(Split(cmb_FormaPagamento.Text, " - ")(0))),
            .CodigoEntidadePdvFormasPagamentoMultiplas = If(IsNumeric(txt_Cliente.Text), CInt(txt_Cliente.Text), CType(Nothing, Integer?)),
            .ValorPagamento = valorPagar}
    End Function

    ''' <summary>
    ''' The sale header for the NFC-e issued from a receivable settled with dedicated TEF: this
    ''' till's company, branch, printer and user, the customer and amount of the transmission
    ''' form, paid (PAGAMENTODADO).
    ''' </summary>
    Private Function PopularDadosPdv(ByVal transmissao As TransmissaoNFCe, ByVal codigoFormaPagamento As Object) As Mivorio.Empresarial.Entities.PDV.Pdv
        Dim Agora As Date = Date.Now
        Return New Mivorio.Empresarial.Entities.PDV.Pdv With {
            .CodigoEmpresa = CInt(Variaveis.Codigo_Empresa), .CodigoFilial = CInt(Variaveis.Codigo_Filial),
            .CodigoEntidade = transmissao.CodigoCliente, .CodigoFormaPagamento = CInt(codigoFormaPagamento),
            .CodigoImpressora = CInt(Val(Variaveis.Nr_Codigo_Impressora_PDV)), .CodigoUsuario = CInt(Variaveis.Codigo_Usuario),
            .CodigoUsuarioAtualizou = CInt(Variaveis.Codigo_Usuario), .Status = Mivorio.Empresarial.Utilitarios.Enums.Faturamento.EStatusLancamento.PAGAMENTODADO,
            .Valor = Decimal.Parse(transmissao.txtValorNFCe.Text), .QuantidadeItens = 1, .TipoNfe = 1,
            .DataLancamento = Agora, .HoraLancamento = Agora, .DataCadastro = Agora, .DataAtualizacao = Agora}
    End Function

    ''' <summary>
    ''' Whether the TEF integration run by the form Ds_Formulario is on for this till: the
    ''' dedicated TEF (frm_TEF_Dedicado) when the setting X_TEF_Dedicado holds "True".
    ''' </summary>
    Private Function VerificarIntegracaoDTef(ByVal Ds_Formulario As String) As Boolean
        Return Ds_Formulario = "frm_TEF_Dedicado" AndAlso CStr(Variaveis.X_TEF_Dedicado) = "True"
    End Function

    ''' <summary>
    ''' Shows a menu item as active or not: "(Ativo)" is added to or taken from its caption.
    ''' </summary>
    Private Sub AtualizarStatusMenu(ByVal Menu As ToolStripMenuItem, ByVal X_Ativo As Boolean)
        Menu.Text = Menu.Text.Replace(" (Ativo)", "").Replace("(Ativo)", "").TrimEnd() & If(X_Ativo, " (Ativo)", "")
    End Sub

End Class
