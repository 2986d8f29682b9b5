' Exports a company's accounting entries for a branch and a period as fixed-width text.
' GerarLayout maps the chosen origin flags to CD_ORIGEM codes and reads the matching entries in
' date order. It then looks up each account they use in the chart of accounts. The output is a CTA
' record for each account found, followed by an LC1 record for each entry. NumeroRegistros is
' reset on every call and filled only once the layout is built.
Imports System.Globalization
Imports System.Text
Imports TalneTix.Entities.Exportacoes.Prosoft.Enums
Imports Origem = Mivorio.Empresarial.Enumerador.OrigemContabilizacao

Namespace TalneTix.Negocios.Exportacoes.Prosoft

    ''' <summary>
    ''' The accounting entries of a company, branch and period (TBL_CONTABIL_LANCAMENTOS_CTB) in the
    ''' fixed layout of the accounting import, lines ended by CR LF: one CTA record per account the
    ''' entries use, then one LC1 record per entry, in the record widths of
    ''' frm_Exportar_Contabilidade_Layout_Fixo's older export. The origins chosen are the positions of the screen's list, whose flags stand
    ''' for: transfers (Manual), daily outflows (Vendas), payables (Compras), receivables
    ''' (Bancario), daily inflows (SPEDFiscal), cheques (EntradasNFSe), sales notes (FluxoDeCaixa),
    ''' purchase notes (RecuperaCheques), requisitions (Folha) and other notes (Viagens).
    ''' </summary>
    Public Class Prosoft

        ''' <summary>
        ''' Reads the constructor's day-first dates and writes amounts with a comma as decimal
        ''' separator.
        ''' </summary>
        Private Shared ReadOnly Brasil As CultureInfo = CultureInfo.GetCultureInfo("pt-BR")

        ''' <summary>The entry origins (CD_ORIGEM) each choice of the screen exports.</summary>
        Private Shared ReadOnly OrigensPorOpcao As New Dictionary(Of OrigemLancamentoContabil, Origem()) From {
            {OrigemLancamentoContabil.Manual, {Origem.TransferenciaEntreContasCorrentes}},
            {OrigemLancamentoContabil.Vendas, {Origem.ContaCorrenteLancamentoDiarioSaida}},
            {OrigemLancamentoContabil.Compras, {Origem.ContasPagar, Origem.ContasPagarBaixa, Origem.ContasPagarPagamentoAntecipado, Origem.PagamentoNotaTerceiro}},
            {OrigemLancamentoContabil.Bancario, {Origem.ContasReceber, Origem.ContasReceberBaixa, Origem.ContasReceberRecebimentoAntecipado}},
            {OrigemLancamentoContabil.SPEDFiscal, {Origem.ContaCorrenteLancamentoDiarioEntrada}},
            {OrigemLancamentoContabil.EntradasNFSe, {Origem.ProcessosBancarios}},
            {OrigemLancamentoContabil.FluxoDeCaixa, {Origem.NotaFaturamento, Origem.NotaSaida, Origem.ContasReceberNotaFaturamento}},
            {OrigemLancamentoContabil.RecuperaCheques, {Origem.NotaEntrada}}}

        ''' <summary>
        ''' Combined flags of the screen; a flag with no entry in OrigensPorOpcao adds no origin.
        ''' </summary>
        Private ReadOnly _origens As OrigemLancamentoContabil
        Private ReadOnly _empresa As Integer
        Private ReadOnly _filial As Integer
        Private ReadOnly _inicio As Date
        Private ReadOnly _fim As Date

        ''' <summary>The number of LC1 records (entries) the last layout holds.</summary>
        Public Property NumeroRegistros As Integer

        ''' <summary>
        ''' CInt throws on non-numeric company or branch text, and Date.Parse throws on an
        ''' unreadable date; times are dropped.
        ''' </summary>
        Public Sub New(ByVal origens As OrigemLancamentoContabil, ByVal empresa As String, ByVal filial As String, ByVal dataInicial As String, ByVal dataFinal As String)
            _origens = origens
            _empresa = CInt(empresa)
            _filial = CInt(filial)
            _inicio = Date.Parse(dataInicial, Brasil).Date
            _fim = Date.Parse(dataFinal, Brasil).Date
        End Sub

        Private Class Lancamento
            Public Property Data As Date
            Public Property Documento As String
            Public Property ContaDebito As Integer?
            Public Property ContaCredito As Integer?
            Public Property Valor As Decimal
            Public Property Historico As String
            Public Property Complemento As String
        End Class

        Private Class Conta
            Public Property Codigo As Integer
            Public Property Vinculada As Integer?
            Public Property Classificacao As String
            Public Property Descricao As String
        End Class

        Public Function GerarLayout() As String
            ' E.g. Compras Or Bancario yields the four payable origins plus the three receivable
            ' ones, seven codes for the IN list.
            Dim origens = OrigensPorOpcao.Where(Function(o) _origens.HasFlag(o.Key)).SelectMany(Function(o) o.Value).Select(Function(o) CInt(o)).ToList()
            NumeroRegistros = 0
            If origens.Count = 0 Then Return ""
            Dim repositorio = Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia
            ' The end bound is the day after _fim, used with "<", so entries at any time on the
            ' final day are included.
            Dim parametros As New List(Of Object) From {_empresa, _filial, _inicio, _fim.AddDays(1)}
            ' The origin codes follow the four fixed values, in the order of the "?" placeholders
            ' built below.
            parametros.AddRange(origens.Cast(Of Object)())
            Dim lancamentos = repositorio.BuscarTodosPorQuery(Of Lancamento)(
                "SELECT L.DT_LANCAMENTO AS Data, L.NR_DOCUMENTO AS Documento, L.CD_CONTA_DEBITO AS ContaDebito, L.CD_CONTA_CREDITO AS ContaCredito, " &
                "L.VL_LANCAMENTO AS Valor, H.DS_HISTORICO AS Historico, L.DS_COMPLEMENTO AS Complemento " &
                "FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB L LEFT JOIN DBO.TBL_CONTABIL_HISTORICO H ON H.CD_HISTORICO = L.CD_HISTORICO " &
                "WHERE L.CD_EMPRESA = ? AND L.CD_FILIAL = ? AND L.DT_LANCAMENTO >= ? AND L.DT_LANCAMENTO < ? " &
                "AND L.CD_ORIGEM IN (" & String.Join(", ", origens.Select(Function(o) "?")) & ") ORDER BY L.DT_LANCAMENTO, L.CD_ID",
                parametros.ToArray())

            ' The accounts of the plan, each under its linked code when it has one.
            Dim contas As New Dictionary(Of Integer, Conta)
            ' Missing or non-positive account codes are skipped, and Distinct queries each account
            ' only once.
            For Each codigo In lancamentos.SelectMany(Function(l) {l.ContaDebito, l.ContaCredito}).Where(Function(c) c.GetValueOrDefault() > 0).Select(Function(c) c.Value).Distinct()
                Dim conta = repositorio.BuscarPorQuery(Of Conta)(
                    "SELECT CD_CONTA AS Codigo, CD_CONTA_VINCULADA AS Vinculada, DS_CLASSIFICACAO AS Classificacao, DS_CONTA AS Descricao " &
                    "FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = ? AND CD_EMPRESA = ?", codigo, _empresa)
                ' An account missing from the plan gets no CTA record, but its entries still
                ' export its own code.
                If conta IsNot Nothing Then contas(codigo) = conta
            Next
            ' Uses the linked code when the account has one; a missing account exports "00000".
            ' PadLeft does not cut, so a code longer than five digits widens the record.
            Dim codigoExportado = Function(codigo As Integer?) As String
                                      Dim conta As Conta = Nothing
                                      Dim valor = codigo.GetValueOrDefault()
                                      If contas.TryGetValue(valor, conta) AndAlso conta.Vinculada.HasValue Then valor = conta.Vinculada.Value
                                      Return valor.ToString().PadLeft(5, "0"c)
                                  End Function

            Dim layout As New StringBuilder
            Dim sequencia = 1
            For Each conta In contas.Values
                layout.Append("CTA").Append(sequencia.ToString().PadLeft(5, "0"c)).Append(Space(3))
                layout.Append(codigoExportado(conta.Codigo))
                ' Punctuation is stripped from the classification, e.g. "1.1.01-2" becomes
                ' "11012", then padded to 15.
                layout.Append(Campo(New String(If(conta.Classificacao, "").Where(Function(c) Not ".,/-".Contains(c)).ToArray()), 15))
                layout.Append(Campo(conta.Descricao, 30))
                layout.Append("1").Append("0").Append(Space(20)).Append(Space(80)).Append("0").Append(Space(44)).Append(vbCrLf)
                sequencia += 1
            Next

            ' LC1 numbering starts again at 00001, independent of the CTA records.
            sequencia = 1
            For Each lancamento In lancamentos
                layout.Append("LC1").Append(sequencia.ToString().PadLeft(5, "0"c)).Append(Space(3)).Append("1")
                layout.Append(lancamento.Data.ToString("ddMMyyyy"))
                layout.Append(Campo(lancamento.Documento, 10)).Append(Space(5)).Append(Space(30)).Append("002")
                layout.Append(codigoExportado(lancamento.ContaDebito)).Append(Space(14)).Append(Space(5))
                layout.Append(codigoExportado(lancamento.ContaCredito)).Append(Space(14)).Append(Space(5))
                ' E.g. 1234.5 becomes "1234,50", padded to "0000000001234,50" (16 characters).
                layout.Append(lancamento.Valor.ToString("0.00", Brasil).PadLeft(16, "0"c))
                ' History and complement are joined and trimmed; if both are empty, the field is
                ' 240 spaces.
                layout.Append(Campo(Trim(lancamento.Historico & " " & lancamento.Complemento), 240))
                layout.Append("C").Append("C").Append(Space(74)).Append(vbCrLf)
                sequencia += 1
            Next
            NumeroRegistros = lancamentos.Count
            Return layout.ToString()
        End Function

        ''' <summary>The text cut to the field's width and filled with spaces on the right.</summary>
        Private Shared Function Campo(ByVal texto As String, ByVal tamanho As Integer) As String
            ' Nothing counts as empty; e.g. Campo("ABC", 5) gives "ABC  " and Campo("ABCDEFG", 5)
            ' gives "ABCDE".
            texto = If(texto, "").Trim()
            Return If(texto.Length > tamanho, texto.Substring(0, tamanho), texto.PadRight(tamanho))
        End Function

    End Class

End Namespace
