' Stand-in for System.Data.SqlClient's connection and data adapter: Mono's SqlClient needs a real
' SQL Server, which PostgreSQL stands in for. They are the OLE DB stand-in's classes (OleDb.vb), so
' their commands go through the ADODB stand-in too. Found before a file's Imports
' System.Data.SqlClient as the global names SqlConnection and SqlDataAdapter.

Public Class SqlConnection
    Inherits OleDbConnection

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub
End Class

Public Class SqlDataAdapter
    Inherits OleDbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(selectCommandText As String, selectConnection As SqlConnection)
        MyBase.New(selectCommandText, selectConnection)
    End Sub
End Class
