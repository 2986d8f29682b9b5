' Each RepositorioBase declared here adds no members of its own. It forwards the parameterless
' constructor and the connection-string and database-type constructor to the base, so any of the
' three names behaves as the same repository.
Imports Mivorio.Empresarial.DBO.Enumeradoes

' The program's base repository (Mivorio.Empresarial.Repositorio.RepositorioBase) under the other
' namespaces its screens import it from.

Namespace Mivorio.Empresarial

    Public Class RepositorioBase
        Inherits Repositorio.RepositorioBase

        ''' <summary>
        ''' Calls the base parameterless constructor implicitly. That constructor binds to the
        ''' connection of the RepositorioBaseEmpresarial instance.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes the connection string and database type to the base unchanged.
        ''' </summary>
        Public Sub New(ByVal stringConexao As String, ByVal tipoBanco As TipoBanco)
            MyBase.New(stringConexao, tipoBanco)
        End Sub
    End Class

End Namespace

Namespace Mivorio.Empresarial.DBO.Repositorios

    Public Class RepositorioBase
        Inherits Repositorio.RepositorioBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal stringConexao As String, ByVal tipoBanco As TipoBanco)
            MyBase.New(stringConexao, tipoBanco)
        End Sub
    End Class

End Namespace

Namespace Mivorio.Empresarial.BD.Repositorio

    ''' <summary>
    ''' Reaches the same base as the other two, written relative to the Mivorio namespace.
    ''' </summary>
    Public Class RepositorioBase
        Inherits Empresarial.Repositorio.RepositorioBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal stringConexao As String, ByVal tipoBanco As TipoBanco)
            MyBase.New(stringConexao, tipoBanco)
        End Sub
    End Class

End Namespace
