' Loads a company record by its code through RepositorioBasico's ObterEntidade, using the
' repository passed in.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports EmpresaEntidade = Mivorio.Empresarial.Entities.Empresa.Empresa

Namespace Mivorio.Empresarial.Repositorio.Empresa

    Public Class EmpresaRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterEmpresa(ByVal codigoEmpresa As Integer) As EmpresaEntidade
            Return ObterEntidade(Of EmpresaEntidade)(codigoEmpresa)
        End Function

    End Class

End Namespace
