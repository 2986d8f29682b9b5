' Reads the I-SIMP movement lines of production orders from two database views, one for entries
' and one for exits, and returns them as RegistroMovimentacao objects. Both public methods only
' pick the view and hand everything to one private method. That method sums quantities and values
' per document and ANP product, averages mass and unit price, filters by emission date, company
' and optionally branch, and orders the rows by ANP product code. The enum sets apart entries and
' exits.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Exportacoes.ISimp

Namespace Mivorio.Empresarial.Entities.Exportacoes.ISimp.Enumeradores

    ''' <summary>Whether an ANP (I-SIMP) movement enters or leaves the installation.</summary>
    Public Enum OperacaoMovimentacao
        ''' <summary>
        ''' The values start at 1, so a default (zero) OperacaoMovimentacao matches neither member.
        ''' </summary>
        Entrada = 1
        Saida = 2
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Entities.Exportacoes.ISimp

    ''' <summary>
    ''' A movement line of the ANP I-SIMP file, with the columns of the I-SIMP movement views
    ''' (SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_*), summed per document and ANP product.
    ''' </summary>
    Public Class RegistroMovimentacao
        ''' <summary>
        ''' Each property carries the name of a column or alias of the query below; NR_QUANTIDADE is
        ''' the sum over the grouped rows.
        ''' </summary>
        Public Property NR_QUANTIDADE As Decimal
        ''' <summary>
        ''' Summed per group like the quantity, not averaged: two rows with factor 1.5 give 3.
        ''' </summary>
        Public Property VL_CONVERSAO_UNIDADE_ISIMP As Decimal
        Public Property NR_REGISTRO_ANP_FILIAL As String
        Public Property NR_INSTALACAO_ENTIDADE As String
        Public Property NR_DOCUMENTO As String
        Public Property NR_OPERACAO_ANP As String
        Public Property NR_OPERACAO_ANP_NAO_REGULADO As String
        Public Property NR_INSTALACAO_FILIAL As String
        Public Property CD_MATERIAL_ANP As String
        Public Property CD_MATERIAL As Long?
        ''' <summary>
        ''' Average of the grouped rows' masses.
        ''' </summary>
        Public Property NR_MASSA_ANP As Decimal
        Public Property NR_CPFCNPJ_ENTIDADE As String
        Public Property CD_RAIS_ANP As String
        Public Property NR_CNAE As String
        Public Property DS_SERIE As String
        Public Property DT_EMISSAO As Date?
        Public Property NR_UNIDADE_ANP As String
        Public Property VL_TOTAL As Decimal
        Public Property NR_CHAVE_NFE As String
        ''' <summary>
        ''' Each row's quantity times its factor, then summed: rows (10, 1.5) and (4, 2) give 15 + 8
        ''' = 23, while NR_QUANTIDADE gives 14.
        ''' </summary>
        Public Property TOTALQUANTIDADE As Decimal
        Public Property CD_FRETE As Integer?
        ''' <summary>
        ''' Average of the grouped rows' unit prices, not total divided by quantity.
        ''' </summary>
        Public Property VL_UNITARIO As Decimal
    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Exportacoes.ISimp

    ''' <summary>The production-order movements of the I-SIMP export, per period, company and (optionally) branch.</summary>
    Public Class IsimpRepositorio

        ''' <summary>
        ''' The one repository shared by both queries.
        ''' </summary>
        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            _repositorio = repositorio
        End Sub

        Public Function ObterMovimentacoesEntradaOrdemProducao(ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer?) As IEnumerable(Of RegistroMovimentacao)
            Return ObterMovimentacoes("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_ENTRADAS", dataInicial, dataFinal, codigoEmpresa, codigoFilial)
        End Function

        Public Function ObterMovimentacoesSaidaOrdemProducao(ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer?) As IEnumerable(Of RegistroMovimentacao)
            Return ObterMovimentacoes("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ORDEM_PRODUCAO_SAIDAS", dataInicial, dataFinal, codigoEmpresa, codigoFilial)
        End Function

        ''' <summary>
        ''' The view name goes into the SQL text itself, not as a bound parameter; both callers pass
        ''' fixed names.
        ''' </summary>
        Private Function ObterMovimentacoes(ByVal visao As String, ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer?) As IEnumerable(Of RegistroMovimentacao)
            ' Columns outside SUM and AVG are all in GROUP BY, so rows that differ in any of them
            ' (e.g. freight code) stay separate lines.
            Dim sql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_CONVERSAO_UNIDADE_ISIMP) AS VL_CONVERSAO_UNIDADE_ISIMP, NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, " &
                      "NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, CD_MATERIAL_ANP, CD_MATERIAL, AVG(NR_MASSA_ANP) AS NR_MASSA_ANP, " &
                      "NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, DS_SERIE, DT_EMISSAO, NR_UNIDADE_ANP, SUM(VL_TOTAL) AS VL_TOTAL, NR_CHAVE_NFE, " &
                      "SUM(NR_QUANTIDADE * VL_CONVERSAO_UNIDADE_ISIMP) AS TOTALQUANTIDADE, CD_FRETE, AVG(VL_UNITARIO) AS VL_UNITARIO " &
                      "FROM DBO." & visao & " WHERE DT_EMISSAO BETWEEN ? AND ? AND CD_EMPRESA = ?" & If(codigoFilial.HasValue, " AND CD_FILIAL = ?", "") & " " &
                      "GROUP BY NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, " &
                      "CD_MATERIAL_ANP, CD_MATERIAL, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, DS_SERIE, DT_EMISSAO, NR_UNIDADE_ANP, NR_CHAVE_NFE, CD_FRETE ORDER BY CD_MATERIAL_ANP"
            ' The order matches the placeholders: start, end, company. BETWEEN includes both
            ' dates, and .Date drops the time of day from the bounds.
            Dim parametros As New List(Of Object) From {dataInicial.Date, dataFinal.Date, codigoEmpresa}
            ' Added last because its placeholder is the last one; with no branch, every branch of
            ' the company is read.
            If codigoFilial.HasValue Then parametros.Add(codigoFilial.Value)
            Return _repositorio.BuscarTodosPorQuery(Of RegistroMovimentacao)(sql, parametros.ToArray())
        End Function

    End Class

End Namespace
