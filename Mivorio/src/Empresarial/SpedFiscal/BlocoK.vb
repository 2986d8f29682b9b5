Imports System.Globalization
Imports System.Text
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.SpedFiscal.Geracao.Leiautes

Namespace Mivorio.Empresarial.SpedFiscal.Geracao.Leiautes

    ''' <summary>A row of K280 (correction of a past period's stock, DBO.SEL_EXPORTA_SPED_FISCAL_K280).</summary>
    Public Class RegistroK280
        Public Property DataEstoque As Date
        Public Property CodigoMaterial As Long
        Public Property CodigoIdentificacao As String
        Public Property QuantidadeCorrecaoPositiva As Decimal
        Public Property QuantidadeCorrecaoNegativa As Decimal
        Public Property TipoEstoque As Integer
        Public Property CodigoProprietario As Integer?
    End Class

    ''' <summary>A joint production order (K290) or a production date by third parties (K300).</summary>
    Public Class RegistroProducaoConjunta
        Public Property CodigoDocumento As String
        Public Property DataInicio As Date?
        Public Property DataFim As Date?
    End Class

    ''' <summary>An item produced (K291/K301) or consumed (K292/K302) in a joint production.</summary>
    Public Class RegistroItemProducao
        ''' <summary>The order code, or the production date, as the view holds it.</summary>
        Public Property Documento As Object
        ''' <summary>The document as the file writes it (a date as ddMMyyyy).</summary>
        Public Property CodigoDocumento As String
        Public Property CodigoMaterial As Long
        Public Property CodigoIdentificacao As String
        Public Property Quantidade As Decimal
    End Class

End Namespace

Namespace Mivorio.Empresarial.SpedFiscal.Geracao

    ''' <summary>
    ''' The registers of block K of the SPED Fiscal file that the generation reads from the
    ''' production views of one branch and period: K280 (stock corrections), K290/K291/K292 (joint
    ''' production of an own production order) and K300/K301/K302 (joint production made by third
    ''' parties). Each method returns the lines and keeps the count of each register.
    ''' </summary>
    Public Class BlocoK

        Private ReadOnly _codigoFilial As Integer
        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _dataInicio As Date
        Private ReadOnly _dataFinal As Date
        Private ReadOnly _dataInventario As Date?
        Private Shared ReadOnly Cultura As New CultureInfo("pt-BR")

        Public Property QuantidadeRegistrosK280 As Integer
        Public Property QuantidadeRegistrosK290 As Integer
        Public Property QuantidadeRegistrosK291 As Integer
        Public Property QuantidadeRegistrosK292 As Integer
        Public Property QuantidadeRegistrosK300 As Integer
        Public Property QuantidadeRegistrosK301 As Integer
        Public Property QuantidadeRegistrosK302 As Integer

        Public Sub New(ByVal codigoFilial As Integer, ByVal codigoEmpresa As Integer, ByVal dataInicio As Date, ByVal dataFinal As Date, ByVal dataInventario As Date?)
            _codigoFilial = codigoFilial
            _codigoEmpresa = codigoEmpresa
            _dataInicio = dataInicio.Date
            _dataFinal = dataFinal.Date
            _dataInventario = dataInventario
        End Sub

        Private ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>
        ''' K280: the corrections registered in the period, summed per stock date, material, kind of
        ''' stock and owner. The owner is written only for stock of or with third parties (kind 1 and 2).
        ''' </summary>
        Public Function ObterBlocoK280(ByVal usarCodigoIdentificacao As Boolean) As String
            Dim linhas = Repositorio.BuscarTodosPorQuery(Of RegistroK280)(
                "SELECT K.DT_ESTOQUE AS DataEstoque, K.CD_MATERIAL AS CodigoMaterial, M.CD_IDENTIFICACAO AS CodigoIdentificacao, " &
                "SUM(K.NR_QUANTIDADE_CORRECAO_POSITIVA) AS QuantidadeCorrecaoPositiva, SUM(K.NR_QUANTIDADE_CORRECAO_NEGATIVA) AS QuantidadeCorrecaoNegativa, " &
                "K.NR_TIPO_ESTOQUE AS TipoEstoque, K.CD_PROPRIETARIO AS CodigoProprietario " &
                "FROM DBO.SEL_EXPORTA_SPED_FISCAL_K280 K LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = K.CD_MATERIAL " &
                "WHERE K.CD_EMPRESA = ? AND K.CD_FILIAL = ? AND K.DT_CADASTRO >= ? AND K.DT_CADASTRO < ? " &
                "GROUP BY K.DT_ESTOQUE, K.CD_MATERIAL, M.CD_IDENTIFICACAO, K.NR_TIPO_ESTOQUE, K.CD_PROPRIETARIO " &
                "ORDER BY K.DT_ESTOQUE, K.CD_MATERIAL",
                _codigoEmpresa, _codigoFilial, _dataInicio, _dataFinal.AddDays(1))

            Dim texto As New StringBuilder
            QuantidadeRegistrosK280 = 0
            For Each linha In linhas
                texto.Append("|K280|").Append(linha.DataEstoque.ToString("ddMMyyyy")).Append("|")
                texto.Append(CodigoItem(linha.CodigoMaterial, linha.CodigoIdentificacao, usarCodigoIdentificacao)).Append("|")
                texto.Append(Quantidade(linha.QuantidadeCorrecaoPositiva)).Append("|")
                texto.Append(Quantidade(linha.QuantidadeCorrecaoNegativa)).Append("|")
                texto.Append(linha.TipoEstoque).Append("|")
                If linha.TipoEstoque <> 0 AndAlso linha.CodigoProprietario.HasValue Then texto.Append(linha.CodigoProprietario.Value)
                texto.Append("|").AppendLine()
                QuantidadeRegistrosK280 += 1
            Next
            Return texto.ToString()
        End Function

        ''' <summary>
        ''' K290 for each joint production order finished in the period, each followed by its K291
        ''' (products) and K292 (consumed items) lines.
        ''' </summary>
        Public Function ObterBlocoProducaoConjuntaOrdemProducao(ByVal usarCodigoIdentificacao As Boolean) As String
            Dim ordens = Repositorio.BuscarTodosPorQuery(Of RegistroProducaoConjunta)(
                "SELECT COD_DOC_OP AS CodigoDocumento, MIN(DT_INI_OP) AS DataInicio, MAX(DT_FIM_OP) AS DataFim FROM DBO.SEL_EXPORTA_SPED_FISCAL_K290 " &
                "WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND DT_FIM_OP >= ? AND DT_FIM_OP < ? GROUP BY COD_DOC_OP ORDER BY MIN(DT_INI_OP), COD_DOC_OP",
                _codigoEmpresa, _codigoFilial, _dataInicio, _dataFinal.AddDays(1))
            Dim produzidos = ItensPorDocumento("SEL_EXPORTA_SPED_FISCAL_K291", "COD_DOC_OP", "DT_FIM_OP")
            Dim consumidos = ItensPorDocumento("SEL_EXPORTA_SPED_FISCAL_K292", "COD_DOC_OP", "DT_FIM_OP")

            Dim texto As New StringBuilder
            QuantidadeRegistrosK290 = 0 : QuantidadeRegistrosK291 = 0 : QuantidadeRegistrosK292 = 0
            For Each ordem In ordens
                texto.Append("|K290|").Append(Data(ordem.DataInicio)).Append("|").Append(Data(ordem.DataFim)).Append("|").Append(ordem.CodigoDocumento).Append("|").AppendLine()
                QuantidadeRegistrosK290 += 1
                QuantidadeRegistrosK291 += EscreverItens(texto, "K291", produzidos, ordem.CodigoDocumento, usarCodigoIdentificacao)
                QuantidadeRegistrosK292 += EscreverItens(texto, "K292", consumidos, ordem.CodigoDocumento, usarCodigoIdentificacao)
            Next
            Return texto.ToString()
        End Function

        ''' <summary>
        ''' K300 for each date of the period with joint production made by third parties, each
        ''' followed by its K301 (products) and K302 (consumed items) lines. Items are written by
        ''' material code.
        ''' </summary>
        Public Function ProducaoConjuntaIndustrializacaoEfetuadaPorTerceiros() As String
            Dim produzidos = ItensPorDocumento("SEL_EXPORTA_SPED_FISCAL_K301", "DT_PRODUCAO", "DT_PRODUCAO")
            Dim consumidos = ItensPorDocumento("SEL_EXPORTA_SPED_FISCAL_K302", "DT_PRODUCAO", "DT_PRODUCAO")
            Dim datas = produzidos.Concat(consumidos).Select(Function(x) x.CodigoDocumento).Distinct().OrderBy(Function(x) Date.ParseExact(x, "ddMMyyyy", Cultura)).ToList()

            Dim texto As New StringBuilder
            QuantidadeRegistrosK300 = 0 : QuantidadeRegistrosK301 = 0 : QuantidadeRegistrosK302 = 0
            For Each dataProducao In datas
                texto.Append("|K300|").Append(dataProducao).Append("|").AppendLine()
                QuantidadeRegistrosK300 += 1
                QuantidadeRegistrosK301 += EscreverItens(texto, "K301", produzidos, dataProducao, False)
                QuantidadeRegistrosK302 += EscreverItens(texto, "K302", consumidos, dataProducao, False)
            Next
            Return texto.ToString()
        End Function

        ''' <summary>The items of a view in the period, summed per document (an order, or a date as ddMMyyyy) and material.</summary>
        Private Function ItensPorDocumento(ByVal view As String, ByVal colunaDocumento As String, ByVal colunaData As String) As List(Of RegistroItemProducao)
            Dim itens = Repositorio.BuscarTodosPorQuery(Of RegistroItemProducao)(String.Format(
                "SELECT V.{1} AS Documento, V.CD_MATERIAL AS CodigoMaterial, M.CD_IDENTIFICACAO AS CodigoIdentificacao, SUM(V.NR_QUANTIDADE) AS Quantidade " &
                "FROM DBO.{0} V LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = V.CD_MATERIAL " &
                "WHERE V.CD_EMPRESA = ? AND V.CD_FILIAL = ? AND V.{2} >= ? AND V.{2} < ? " &
                "GROUP BY V.{1}, V.CD_MATERIAL, M.CD_IDENTIFICACAO ORDER BY V.CD_MATERIAL", view, colunaDocumento, colunaData),
                _codigoEmpresa, _codigoFilial, _dataInicio, _dataFinal.AddDays(1))
            For Each item In itens
                item.CodigoDocumento = If(TypeOf item.Documento Is Date, CDate(item.Documento).ToString("ddMMyyyy"), Convert.ToString(item.Documento))
            Next
            Return itens
        End Function

        Private Function EscreverItens(ByVal texto As StringBuilder, ByVal registro As String, ByVal itens As List(Of RegistroItemProducao), ByVal documento As String, ByVal usarCodigoIdentificacao As Boolean) As Integer
            Dim total As Integer = 0
            For Each item In itens.Where(Function(x) x.CodigoDocumento = documento)
                texto.Append("|").Append(registro).Append("|").Append(CodigoItem(item.CodigoMaterial, item.CodigoIdentificacao, usarCodigoIdentificacao)).Append("|")
                texto.Append(Quantidade(item.Quantidade)).Append("|").AppendLine()
                total += 1
            Next
            Return total
        End Function

        Private Shared Function CodigoItem(ByVal codigoMaterial As Long, ByVal codigoIdentificacao As String, ByVal usarCodigoIdentificacao As Boolean) As String
            Return If(usarCodigoIdentificacao, codigoIdentificacao, codigoMaterial.ToString())
        End Function

        ''' <summary>Quantities as the file writes them: comma decimals, three places, no grouping.</summary>
        Private Shared Function Quantidade(ByVal valor As Decimal) As String
            Return valor.ToString("0.000", Cultura)
        End Function

        Private Shared Function Data(ByVal valor As Date?) As String
            Return If(valor.HasValue, valor.Value.ToString("ddMMyyyy"), "")
        End Function

    End Class

End Namespace
