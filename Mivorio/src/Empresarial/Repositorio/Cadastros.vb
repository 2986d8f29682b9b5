' Reads entities and what hangs off them, such as carrier status, the entity of a company branch,
' the entity's classification and city, and the PAF configuration of a state. Lookups go through
' RepositorioBasico's ObterEntidade/ObterEntidades with a WHERE fragment and parameters, and each
' one takes the first match or Nothing.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Entidades

Namespace Mivorio.Empresarial.Repositorio.Cadastros

    ''' <summary>Entities (customers, carriers, branches), their cities and classifications.</summary>
    Public Class EntidadeRepositorio
        Inherits RepositorioBasico

        ''' <summary>
        ''' Without an argument it works on the shared instance from
        ''' RepositorioBaseEmpresarial.ObterInstancia.
        ''' </summary>
        Public Sub New()
            MyBase.New(RepositorioBaseEmpresarial.ObterInstancia)
        End Sub

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Overloads Function ObterEntidade(ByVal codigoEntidade As Integer) As Entidade
            Return ObterEntidade(Of Entidade)(codigoEntidade)
        End Function

        ''' <summary>
        ''' Same query and result as ObterEntidade.
        ''' </summary>
        Public Function BuscarEntidade(ByVal codigoEntidade As Integer) As Entidade
            Return ObterEntidade(Of Entidade)(codigoEntidade)
        End Function

        ''' <summary>The entity only when it is registered as a carrier.</summary>
        Public Function ObterEntidadeTransportador(ByVal codigoEntidade As Integer) As Entidade
            ' Nothing both when the entity does not exist and when it is not flagged as a carrier.
            Return ObterEntidades(Of Entidade)("CD_ENTIDADE = ? AND X_TRANSPORTADOR = 1", codigoEntidade).FirstOrDefault()
        End Function

        ''' <summary>The entity that stands for the company's branch (TBL_EMPRESAS_FILIAIS.CD_ENTIDADE).</summary>
        Public Function BuscarEntidadeFilial(ByVal codigoFilial As Integer, ByVal codigoEmpresa As Integer) As Entidade
            ' Note the argument order: branch first, then company.
            Return ObterEntidades(Of Entidade)("CD_ENTIDADE = (SELECT CD_ENTIDADE FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = ? AND CD_EMPRESA = ?)", codigoFilial, codigoEmpresa).FirstOrDefault()
        End Function

        Public Function BuscarEntidadeClassificacao(ByVal codigoEntidade As Integer) As EntidadeClassificacao
            ' Resolved through the entity's CD_CLASSIFICACAO. An entity without one yields
            ' Nothing.
            Return ObterEntidades(Of EntidadeClassificacao)("CD_CLASSIFICACAO = (SELECT CD_CLASSIFICACAO FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?)", codigoEntidade).FirstOrDefault()
        End Function

        ''' <summary>The city of the entity.</summary>
        Public Function BuscarEntidadeCidade(ByVal codigoEntidade As Integer) As Cidade
            Return ObterEntidades(Of Cidade)("CD_CIDADE = (SELECT CD_CIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?)", codigoEntidade).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Same result as BuscarEntidadeCidade.
        ''' </summary>
        Public Function BuscarCidadeEntidade(ByVal codigoEntidade As Integer) As Cidade
            Return BuscarEntidadeCidade(codigoEntidade)
        End Function

        ''' <summary>The PAF configuration (ER version) the state works with, 0 when none.</summary>
        Public Function ObterCodigoConfiguracaoPafEcPorEstado(ByVal uf As String) As Integer
            ' A Nothing state is sent as an empty string, and surrounding spaces are trimmed
            ' before matching DS_UF.
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT CD_CONFIGURACAO_PAF_ECF FROM DBO.TBL_ENDERECO_ESTADOS WHERE DS_UF = ?", If(uf, "").Trim())
        End Function

    End Class

End Namespace
