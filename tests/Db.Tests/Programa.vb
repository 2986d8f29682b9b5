Imports System.Reflection

''' <summary>
''' 002's modules (Variaveis, ConexaoBd, Funcoes) are Friend to prjPDV.exe: the tests read their
''' fields and call their functions by name.
''' </summary>
Friend Module Programa

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static

    Private Function Modulo(nome As String) As Type
        Return GetType(prj_PDV.IntegracaoLogin).Assembly.GetType("prj_PDV." & nome, True)
    End Function

    Public Function Valor(nomeModulo As String, campo As String) As Object
        Return Modulo(nomeModulo).GetField(campo, Todos).GetValue(Nothing)
    End Function

    Public Function Chamar(nomeModulo As String, funcao As String, ParamArray argumentos() As Object) As Object
        Dim metodo = Modulo(nomeModulo).GetMethods(Todos).Single(Function(m) m.Name = funcao AndAlso m.GetParameters().Length = argumentos.Length)
        Return metodo.Invoke(Nothing, argumentos)
    End Function

End Module
