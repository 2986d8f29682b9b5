Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Utilitarios

    ''' <summary>Database helpers of the library, on the program's shared connection.</summary>
    Public NotInheritable Class Funcoes

        Private Sub New()
        End Sub

        ''' <summary>How many rows of the table the condition (an SQL WHERE text; empty for all) selects.</summary>
        Public Shared Function Busca_Count(ByVal tabela As String, ByVal condicao As String) As Long
            Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Long)("SELECT COUNT(*) FROM DBO." & tabela & If(String.IsNullOrWhiteSpace(condicao), "", " WHERE " & condicao))
        End Function

    End Class

End Namespace
