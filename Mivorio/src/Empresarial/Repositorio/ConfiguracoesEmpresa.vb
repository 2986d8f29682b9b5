Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresaria.DBO.Repositorios
Imports ConfiguracaoSped = Mivorio.Empresarial.BD.Tabelas.ConfiguracaoEmpresaSped

Namespace Mivorio.Empresarial.BD.Tabelas

    ''' <summary>The SPED Fiscal settings of a branch (TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED).</summary>
    <Table("TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED", Schema:="DBO")>
    Public Class ConfiguracaoEmpresaSped
        <Key><Column("CD_FILIAL")> Public Property CodigoFilial As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("X_GERAR_1601")> Public Property Gerar1601 As Boolean
        <Column("X_GERAR_SOMENTE_K200_K280")> Public Property GerarSomenteRegistroK200K280 As Boolean?
        <Column("X_GERAR_C177_MODELO_55")> Public Property GerarRegistroC177Modelo55 As Boolean
        <Column("X_GERAR_C177_MODELO_65")> Public Property GerarRegistroC177Modelo65 As Boolean
        <Column("X_BLOCO_K280")> Public Property GerarRegistroK280 As Boolean
        ''' <summary>Subgroup codes left out of the inventory, separated by ";".</summary>
        <Column("DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO")> Public Property SubgrupoNaoMostrarInventario As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.ConfiguracoesEmpresa.Sped

    ''' <summary>Reads the SPED Fiscal settings of a company's branches.</summary>
    Public Class ConfiguracaoEmpresaSped
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        ''' <summary>The settings of the branch (of the company's first branch when none is given); defaults when there are none.</summary>
        Public Function ObterConfiguracaoEmpresaSped(ByVal codigoEmpresa As Integer, Optional ByVal codigoFilial As Integer? = Nothing) As ConfiguracaoSped
            Dim configuracao = If(codigoFilial.HasValue,
                                  ObterEntidades(Of ConfiguracaoSped)("CD_EMPRESA = ? AND CD_FILIAL = ?", codigoEmpresa, codigoFilial.Value),
                                  ObterEntidades(Of ConfiguracaoSped)("CD_EMPRESA = ? ORDER BY CD_FILIAL", codigoEmpresa)).FirstOrDefault()
            Return If(configuracao, New ConfiguracaoSped With {.CodigoEmpresa = codigoEmpresa, .CodigoFilial = If(codigoFilial, 0)})
        End Function

    End Class

End Namespace
