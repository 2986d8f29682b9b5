' Maps the company-branch table to Filial and looks up one branch by both branch and company code.
' The parameterless constructor binds to the repository that
' RepositorioBaseEmpresarial.ObterInstancia returns. The other constructor uses one the caller
' supplies.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Repositorio.FilialRepositorio

    Public Class FilialRepositorio
        Inherits RepositorioBasico

        Public Sub New()
            ' Every FilialRepositorio built this way reads through the same object that
            ' ObterInstancia returns.
            MyBase.New(RepositorioBaseEmpresarial.ObterInstancia)
        End Sub

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterFilial(ByVal codigoFilial As Integer, ByVal codigoEmpresa As Integer) As Filial
            ' Both codes are matched, so a branch code under another company gives Nothing.
            Return ObterEntidades(Of Filial)("CD_FILIAL = ? AND CD_EMPRESA = ?", codigoFilial, codigoEmpresa).FirstOrDefault()
        End Function

    End Class

    ''' <summary>A branch of a company (TBL_EMPRESAS_FILIAIS).</summary>
    <Table("TBL_EMPRESAS_FILIAIS", Schema:="DBO")>
    Public Class Filial
        ''' <summary>
        ''' [Key] marks CD_FILIAL as the column that key lookups and updates match on. Inserts skip
        ''' it.
        ''' </summary>
        <Key><Column("CD_FILIAL")> Public Property Codigo As Integer
        <Column("CD_EMPRESA")> Public Property CodigoEmpresa As Integer
        <Column("CD_ENTIDADE")> Public Property CodigoEntidade As Integer
        <Column("DS_FILIAL")> Public Property Descricao As String
        <Column("CD_ALMOXARIFADO_PADRAO")> Public Property CodigoAlmoxarifadoPadrao As Integer
    End Class

End Namespace
