Imports System.Windows.Forms
Imports jalneMex

''' <summary>What the export tests share: the program's connection string to the seed database, SQL
''' run with ? values on Variaveis.CnBanco, and a screen's controls by name.</summary>
Friend Module Banco

    Friend Const Conexao As String = "Provider=SQLOLEDB.1;Password=pdv;User ID=pdv;Initial Catalog=pdv;Data Source=localhost"

    Friend Sub Executar(sql As String, ParamArray valores() As Object)
        Dim comando As New ADODB.Command
        comando.ActiveConnection = Variaveis.CnBanco
        comando.CommandText = sql
        For Each valor In valores
            comando.Parameters.Append(comando.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, valor))
        Next
        comando.Execute()
    End Sub

    ' The screen's controls are Friend to jalneMex, so the test reaches them by name.
    Friend Function Campo(Of T As Control)(tela As Form, nome As String) As T
        Return DirectCast(tela.Controls.Find(nome, True)(0), T)
    End Function

End Module
