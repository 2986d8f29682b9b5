' Drives the card and Pix payments of a PDV sale through Stone POS terminals.
' IntegracaoStonePdvServico stores a payment row, then posts it as an open order to the terminal
' of the sale's printer and keeps the order id on the row. Later it polls the order, saving the
' brand and NSU once it is paid, and finally closes each open order as paid or cancelled.
' IntegracaoStoneWebHookServico polls all of a sale's orders through that service, and
' IntegracaoStoneServico cancels them. Every Stone call builds a new ClienteStone, which reads the
' branch settings and throws when they are missing.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.TEF.Entidades.Base

Namespace Mivorio.Empresarial.Negocios.Integracoes.Stone.Pdv

    ''' <summary>
    ''' The Stone POS payments of a PDV sale: each payment row (TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS)
    ''' becomes an order on the branch's POS terminal (TBL_PDV_IMPRESSORAS.DS_SERIAL_POS_STONE of the
    ''' sale's printer); its id is kept in DS_PEDIDO_STONE until the order is closed.
    ''' </summary>
    Public Class IntegracaoStonePdvServico

        Private ReadOnly _repositorio As RepositorioBaseAdodb
        Private ReadOnly _pdvRepositorio As PdvRepositorio
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer
        ''' <summary>
        ''' Used only by EnvioPedidoPagamentoPdv, for the sale's terminal and the order code. The
        ''' closing and printing methods take the sale as a parameter instead.
        ''' </summary>
        Private ReadOnly _codigoPdv As Integer
        Private ReadOnly _codigoUsuario As Integer

        Public Sub New(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal repositorio As RepositorioBaseAdodb, ByVal codigoPdv As Integer, ByVal codigoUsuario As Integer)
            _repositorio = repositorio
            _pdvRepositorio = New PdvRepositorio(repositorio)
            _codigoEmpresa = codigoEmpresa
            _codigoFilial = codigoFilial
            _codigoPdv = codigoPdv
            _codigoUsuario = codigoUsuario
        End Sub

        ''' <summary>
        ''' Writes the generated key back into the entity. EnvioPedidoPagamentoPdv needs
        ''' pagamento.Codigo both for the order code and for the UPDATE by CD_ID, so insert first.
        ''' </summary>
        Public Function InserirPagamentoMultiplasFormas(ByVal pagamento As PdvFormasPagamentoMultiplas) As PdvFormasPagamentoMultiplas
            pagamento.Codigo = _pdvRepositorio.InserirPdvFormasPagamentoMultiplas(pagamento)
            Return pagamento
        End Function

        Public Sub AtualizarPagamentoMultiplasFormas(ByVal pagamento As PdvFormasPagamentoMultiplas)
            _pdvRepositorio.AtualizarEntidade(pagamento)
        End Sub

        ''' <summary>Sends the payment to the sale's POS terminal as an order of its amount.</summary>
        Public Sub EnvioPedidoPagamentoPdv(ByVal transacao As DadosTransacao, ByVal pagamento As PdvFormasPagamentoMultiplas, ByVal tefPos As Boolean)
            ' Payments not meant for the POS terminal leave no order and no DS_PEDIDO_STONE, so
            ' the polling and closing methods ignore them.
            If Not tefPos Then Return
            Dim serial = _repositorio.BuscarPorQuery(Of String)(
                "SELECT I.DS_SERIAL_POS_STONE FROM DBO.TBL_PDV P JOIN DBO.TBL_PDV_IMPRESSORAS I ON I.CD_IMPRESSORA = P.CD_IMPRESSORA WHERE P.CD_PDV = ?", _codigoPdv)
            ' Pix takes precedence over credit. Anything that is neither becomes a debit order.
            Dim tipo = If(transacao.TransacaoPix, "pix", If(transacao.TransacaoCredito, "credit", "debit"))
            ' The API takes integer cents. A zero transaction value falls back to the payment
            ' row's amount, so 25.90 on either side gives 2590.
            Dim centavos = CLng(Math.Round(If(transacao.Valor = 0, pagamento.ValorPagamento, transacao.Valor) * 100))
            ' The order stays open ("closed" False) with a single item worth the full amount, and
            ' it is shown only on the terminal whose serial was read above. Installments are at
            ' least 1. The code "<pdv>-<payment id>" ties the order back to the row.
            Dim pedido = New ClienteStone(_repositorio, _codigoEmpresa, _codigoFilial).Enviar("POST", "/orders", New Dictionary(Of String, Object) From {
                {"code", String.Format("{0}-{1}", _codigoPdv, pagamento.Codigo)},
                {"closed", False},
                {"items", {New Dictionary(Of String, Object) From {{"amount", centavos}, {"description", "PDV " & _codigoPdv}, {"quantity", 1}, {"code", "PDV"}}}},
                {"poi_payment_settings", New Dictionary(Of String, Object) From {
                    {"visible", True},
                    {"devices_serial_number", {serial}},
                    {"payment_setup", New Dictionary(Of String, Object) From {
                        {"type", tipo}, {"installments", Math.Max(1, transacao.QuantidadeParcelas)}, {"installment_type", If(transacao.PagamentoAVista, "none", "merchant")}}}}}})
            ' Storing the id with X_PEDIDO_STONE_FECHADO = 0 is what makes ConsultarPagamento and
            ' FechamentoPedidos find this order later. If the POST throws, the row keeps no order
            ' id.
            _repositorio.ExecutarComando("UPDATE DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS SET DS_PEDIDO_STONE = ?, X_PEDIDO_STONE_FECHADO = 0 WHERE CD_ID = ?", CStr(pedido("id")), pagamento.Codigo)
        End Sub

        ''' <summary>Looks the payment's order up; when paid, saves its brand and NSU and returns True.</summary>
        Public Function ConsultarPagamento(ByVal codigoPagamento As Integer) As Boolean
            Dim pedido = _repositorio.BuscarPorQuery(Of String)("SELECT DS_PEDIDO_STONE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_ID = ?", codigoPagamento)
            ' A row without an order, or an unknown id, counts as not paid rather than as an
            ' error.
            If String.IsNullOrEmpty(pedido) Then Return False
            ' ObterPagamento returns Nothing for any status other than "paid", so pending or
            ' failed orders all fall through to False.
            Dim pago = New ClienteStone(_repositorio, _codigoEmpresa, _codigoFilial).ObterPagamento(pedido)
            If pago Is Nothing Then Return False
            _repositorio.ExecutarComando("UPDATE DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS SET DS_BANDEIRA = ?, NR_NSU = ? WHERE CD_ID = ?", pago.Item1, pago.Item2, codigoPagamento)
            Return True
        End Function

        ''' <summary>Closes the sale's open orders: as paid, or cancelled when cancelar is True.</summary>
        Public Sub FechamentoPedidos(ByVal codigoPdv As Integer, ByVal cancelar As Boolean)
            ' Uses the codigoPdv parameter, not the one given to the constructor. Only orders
            ' still marked open are closed, so a second call after a full run sends nothing.
            Dim pedidos = _repositorio.BuscarTodosPorQuery(Of String)(
                "SELECT DS_PEDIDO_STONE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = ? AND DS_PEDIDO_STONE IS NOT NULL AND X_PEDIDO_STONE_FECHADO = 0", codigoPdv)
            If pedidos.Count = 0 Then Return
            Dim cliente As New ClienteStone(_repositorio, _codigoEmpresa, _codigoFilial)
            For Each pedido In pedidos
                ' Each order is closed and marked on its own. If a PATCH throws, the orders before
                ' it stay marked closed and the rest stay open for a later call.
                cliente.Enviar("PATCH", "/orders/" & Uri.EscapeDataString(pedido) & "/closed", New Dictionary(Of String, Object) From {{"status", If(cancelar, "canceled", "paid")}})
                _repositorio.ExecutarComando("UPDATE DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS SET X_PEDIDO_STONE_FECHADO = 1 WHERE CD_PDV = ? AND DS_PEDIDO_STONE = ?", codigoPdv, pedido)
            Next
        End Sub

        ''' <summary>Prints the sale's NFC-e summary (number, access key, total) on the POS terminal.</summary>
        Public Sub ImprimirNotaFiscal(ByVal codigoPdv As Integer)
            ' The sale and its printer's terminal serial come in one row. When the join finds
            ' nothing, nothing is printed.
            Dim venda As Object = _repositorio.BuscarPorQuery(Of Object)(
                "SELECT P.NR_CUPOM_FISCAL, P.NR_CHAVE_NFE, P.VL_TOTAL_CUPOM, I.DS_SERIAL_POS_STONE FROM DBO.TBL_PDV P JOIN DBO.TBL_PDV_IMPRESSORAS I ON I.CD_IMPRESSORA = P.CD_IMPRESSORA WHERE P.CD_PDV = ?", codigoPdv)
            If venda Is Nothing Then Return
            ' Lines are separated by vbLf. The total uses two decimals in the current culture's
            ' number format.
            Dim texto = String.Format("NFC-e {0}{1}Chave: {2}{1}Total: {3:N2}", venda.NR_CUPOM_FISCAL, vbLf, venda.NR_CHAVE_NFE, venda.VL_TOTAL_CUPOM)
            Dim cliente As New ClienteStone(_repositorio, _codigoEmpresa, _codigoFilial)
            cliente.Enviar("POST", "/devices/" & Uri.EscapeDataString(CStr(venda.DS_SERIAL_POS_STONE)) & "/prints", New Dictionary(Of String, Object) From {{"content", texto}})
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Integracoes.Stone.Empresarial

    ''' <summary>Confirmation of a sale's Stone payments while the operator waits.</summary>
    Public Class IntegracaoStoneWebHookServico

        Private ReadOnly _repositorio As RepositorioBaseAdodb
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer

        Public Sub New(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal repositorio As RepositorioBaseAdodb)
            _repositorio = repositorio
            _codigoEmpresa = codigoEmpresa
            _codigoFilial = codigoFilial
        End Sub

        ''' <summary>True once every Stone order of the sale is paid (their brand and NSU are saved).</summary>
        Public Function ValidarPagamento(ByVal codigoPdv As Integer) As Boolean
            ' Takes every row that ever got an order, closed or not.
            Dim pagamentos = _repositorio.BuscarTodosPorQuery(Of Integer)(
                "SELECT CD_ID FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = ? AND DS_PEDIDO_STONE IS NOT NULL", codigoPdv)
            ' A sale with no Stone orders is reported as not validated.
            If pagamentos.Count = 0 Then Return False
            Dim servico As New Pdv.IntegracaoStonePdvServico(_codigoEmpresa, _codigoFilial, _repositorio, codigoPdv, 0)
            ' All stops at the first order that is not paid, so later orders are not queried in
            ' that pass. Each paid one has its brand and NSU saved as a side effect.
            Return pagamentos.All(Function(codigo) servico.ConsultarPagamento(codigo))
        End Function

        Public Sub ExlcuirMultiplasFormasPagamento(ByVal codigoPdv As Integer)
            ' Deleting the rows also drops their DS_PEDIDO_STONE, so FechamentoPedidos can no
            ' longer reach those orders afterwards.
            _repositorio.ExecutarComando("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = ?", codigoPdv)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Integracoes.Stone

    ''' <summary>Stone orders of a sale or title from the financial side (cancelling a sale closes them).</summary>
    Public Class IntegracaoStoneServico

        Private ReadOnly _servicoPdv As Pdv.IntegracaoStonePdvServico

        Public Sub New(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal repositorio As RepositorioBaseAdodb, ByVal codigoPdv As Integer, ByVal codigoUsuario As Integer, ByVal origem As OrigemPagamento)
            _servicoPdv = New Pdv.IntegracaoStonePdvServico(codigoEmpresa, codigoFilial, repositorio, codigoPdv, codigoUsuario)
        End Sub

        ''' <summary>Cancels the sale's open Stone orders.</summary>
        Public Sub FechamentoPedidosPDV(ByVal codigoPdv As Integer)
            ' Cancels using the sale passed here, which may differ from the one given to the
            ' constructor.
            _servicoPdv.FechamentoPedidos(codigoPdv, True)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento

    ''' <summary>What originated a payment or a financial entry.</summary>
    Public Enum OrigemPagamento
        ''' <summary>
        ''' The numbers are explicit, so stored values keep their meaning if members are reordered.
        ''' </summary>
        Pagamentos = 1
        PDV = 2
        Antecipacao = 3
        Transferencias = 4
        DevolucaoFaturamento = 5
        ImportacaoNota = 6
        PagamentoNotaTerceiro = 7
        PrestacaoConta = 8
        ComissaoReversao = 9
    End Enum

End Namespace
