Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios.Fcp.Dtos
Imports Mivorio.Empresarial.Negocios.Fcp.Enum

Namespace Mivorio.Empresarial.Negocios.Fcp.Enum

    ''' <summary>Which kind of note an item belongs to, and so its item table.</summary>
    Public Enum OrigemLancamento
        NotaFaturamento = 1
        NotaEmitida = 2
        NotaEntrada = 3
        Pdv = 4
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Negocios.Fcp.Dtos

    ''' <summary>The FCP (Fundo de Combate à Pobreza) of an item: its rate, base and value.</summary>
    Public Class CalcularFcpRetornoDto
        Public Property PercentualFcp As Decimal
        Public Property ValorBaseFcp As Decimal
        Public Property ValorFcp As Decimal
    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Fcp

    ''' <summary>
    ''' The FCP of the items: the material's FCP rate in the state of the branch
    ''' (SEL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP, as the PDV reads it) applied to the item's ICMS base.
    ''' </summary>
    Public Class FcpServico

        Private ReadOnly _contexto As BancoContexto
        Private ReadOnly _codigoFilial As Integer
        Private ReadOnly _codigoEmpresa As Integer

        Public Sub New(ByVal contexto As BancoContexto, ByVal codigoFilial As Long, ByVal codigoEmpresa As Long)
            _contexto = contexto
            _codigoFilial = CInt(codigoFilial)
            _codigoEmpresa = CInt(codigoEmpresa)
        End Sub

        ''' <summary>The FCP rate of the material in the branch's state; 0 without a material or a rate.</summary>
        Public Function CalcularPercentualFcp(ByVal codigoMaterial As Object, ByVal codigoNatureza As Object, ByVal codigoFilial As Long) As Decimal
            If Not IsNumeric(codigoMaterial) Then Return 0D
            Return _contexto.RepositorioBase.BuscarPorQuery(Of Decimal)(
                "SELECT COALESCE(MAX(A.PR_FCP_MATERIAL), 0) FROM DBO.SEL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP A WHERE A.CD_MATERIAL = ? AND A.DS_UF = " &
                "(SELECT C.DS_UF FROM DBO.TBL_EMPRESAS_FILIAIS F INNER JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = F.CD_ENTIDADE INNER JOIN DBO.TBL_ENDERECO_CIDADES C ON C.CD_CIDADE = E.CD_CIDADE WHERE F.CD_FILIAL = ? AND F.CD_EMPRESA = ?)",
                CLng(codigoMaterial), CInt(codigoFilial), _codigoEmpresa)
        End Function

        ''' <summary>The item's FCP: the rate times its ICMS base, rounded to cents.</summary>
        Public Function CalcularFcp(ByVal codigoLancamento As Integer, ByVal codigoItem As Integer, ByVal codigoMaterial As Object, ByVal codigoNatureza As Object, ByVal codigoFilial As Long, ByVal origem As OrigemLancamento) As CalcularFcpRetornoDto
            Dim tabela As String, chave As String
            Select Case origem
                Case OrigemLancamento.NotaFaturamento : tabela = "TBL_NOTAS_FATURAMENTO_ITENS" : chave = "CD_LANCAMENTO"
                Case OrigemLancamento.NotaEmitida : tabela = "TBL_NOTAS_EMITIDAS_ITENS" : chave = "CD_NOTA"
                Case OrigemLancamento.NotaEntrada : tabela = "TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS" : chave = "CD_ENTRADA"
                Case Else : tabela = "TBL_PDV_ITENS" : chave = "CD_PDV"
            End Select
            Dim percentual = CalcularPercentualFcp(codigoMaterial, codigoNatureza, codigoFilial)
            Dim baseIcms = _contexto.RepositorioBase.BuscarPorQuery(Of Decimal)(String.Format("SELECT COALESCE(SUM(VL_BASE_ICMS), 0) FROM DBO.{0} WHERE {1} = ? AND CD_ITEM = ?", tabela, chave), codigoLancamento, codigoItem)
            Return New CalcularFcpRetornoDto With {.PercentualFcp = percentual, .ValorBaseFcp = baseIcms, .ValorFcp = Math.Round(baseIcms * percentual / 100D, 2)}
        End Function

    End Class

End Namespace
