Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.IntegracaoTributario

    ''' <summary>What an integration with the tax bookkeeping carries.</summary>
    Public Enum TipoIntegracao
        CONTAS_A_RECEBER = 1
        CONTAS_A_PAGAR = 2
        IMPORTACAO_CONTAS_A_RECEBER_MANUAIS = 3
        IMPORTTAR_CONTAS_A_PAGAR_MANUAIS = 4
        IMPORTACAO_CONTAS_A_RECEBER_AGRUPADAS = 5
        IMPORTACAO_CONTAS_A_PAGAR_AGRUPADAS = 6
    End Enum

    ''' <summary>Which settlements of duplicates an integration takes.</summary>
    Public Enum OrigemDuplicata
        DuplicataContasAReceberBaixasManual = 13
        DuplicataContasAPagarBaixasManual = 14
    End Enum

    ''' <summary>The lookups the tax integrations of a company and branch share.</summary>
    Public Class UtilitariosBusca

        Private ReadOnly _codigoEmpresa As Integer
        Private ReadOnly _codigoFilial As Integer

        Public Sub New(ByVal codigoEmpresa As Long, ByVal codigoFilial As Long)
            _codigoEmpresa = CInt(codigoEmpresa)
            _codigoFilial = CInt(codigoFilial)
        End Sub

        ''' <summary>The registered connection to the tax database (TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO), Nothing when unknown.</summary>
        Public Function BuscarConexaoBancoFireBird(ByVal codigoConexao As Integer) As GerenciadorFirebirdPostgreSql
            Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of GerenciadorFirebirdPostgreSql)(
                "SELECT CD_CONEXAO AS Codigo, DS_CONEXAO AS Descricao, DS_SERVIDOR AS DescricaoServidor, DS_NOME_BANCO AS NomeBanco, NR_PORTA AS NumeroPorta, DS_SENHA AS Senha, DS_USUARIO AS Usuario " &
                "FROM DBO.TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO WHERE CD_CONEXAO = ?", codigoConexao)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Dominio.Entidades.IntegracaoTributario

    ''' <summary>A material's stock position of the period's inventory (DBO.SEL_EXPORTA_SPED_FISCAL_H010), for register H020.</summary>
    Public Class InventarioH020
        Public Property CodigoFilial As Integer
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilialMivorio As Integer?
        Public Property CodigoEmpresaMivorio As Integer?
        Public Property CodigoMaterial As Integer
        Public Property CodigoReferencia As String
        Public Property NrEstoquePosicao As Decimal
        Public Property ValorCustoMedioPosicao As Decimal
    End Class

End Namespace
