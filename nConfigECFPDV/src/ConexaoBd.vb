''' <summary>
''' The database connection that Abre_Link opens from conexao.xml and Fecha_Link closes.
''' </summary>
Module ConexaoBd

    Public CnBanco As New ADODB.Connection
    Public User_DB As String = ""
    Public Senha_DB As String = ""

End Module
