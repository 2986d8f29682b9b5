' Stand-in for System.Data.OleDb's connection, command, data adapter and command builder (the
' SQLOLEDB provider): Mono's OleDb throws NotImplementedException. Every command is handed to the
' ADODB stand-in (the same connection-string parsing, T-SQL rewrite and PostgreSQL); a recordset's
' rows, columns and types fill the DataSet or DataTable. The classes stand in the global namespace
' and in a global namespace OleDb, which Visual Basic finds before a file's Imports
' System.Data.OleDb, so the program's "OleDbDataAdapter" and "OleDb.OleDbDataAdapter" reach them.
Imports System.Data.Common

''' <summary>An OLE DB connection: an ADODB connection opened on the same connection string.</summary>
Public Class OleDbConnection
    Inherits DbConnection
    Friend ReadOnly Ado As New ADODB.Connection

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString As String = ""

    Public Overrides ReadOnly Property Database As String
        Get
            Return Ado.DefaultDatabase
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return If(Ado.State = ADODB.ObjectStateEnum.adStateOpen, ConnectionState.Open, ConnectionState.Closed)
        End Get
    End Property

    Public Overrides Sub Open()
        Ado.Open(ConnectionString)
    End Sub

    Public Overrides Sub Close()
        If Ado.State = ADODB.ObjectStateEnum.adStateOpen Then Ado.Close()
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Throw New NotSupportedException()
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Throw New NotSupportedException()
    End Function

    Public Shadows Function CreateCommand() As OleDbCommand
        Return New OleDbCommand("", Me)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return CreateCommand()
    End Function

    ''' <summary>The provider's schema rows, as GetSchema gives them (the only caller lists an Excel
    ''' workbook's sheets, which no provider here reads).</summary>
    Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
        Return GetSchema("Tables")
    End Function
End Class

''' <summary>An OLE DB command: its text and ? parameters (bound in order) run as an ADODB command.</summary>
Public Class OleDbCommand
    Inherits DbCommand
    Private ReadOnly _parameters As DbParameterCollection = New Npgsql.NpgsqlCommand().Parameters

    Public Sub New()
    End Sub

    Public Sub New(cmdText As String)
        CommandText = cmdText
    End Sub

    Public Sub New(cmdText As String, connection As OleDbConnection)
        CommandText = cmdText
        Me.Connection = connection
    End Sub

    Public Overrides Property CommandText As String = ""
    Public Overrides Property CommandTimeout As Integer = 30
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Public Shadows Property Connection As OleDbConnection
        Get
            Return CType(DbConnection, OleDbConnection)
        End Get
        Set(value As OleDbConnection)
            DbConnection = value
        End Set
    End Property

    Public Shadows ReadOnly Property Parameters As Npgsql.NpgsqlParameterCollection
        Get
            Return CType(_parameters, Npgsql.NpgsqlParameterCollection)
        End Get
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return _parameters
        End Get
    End Property

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New Npgsql.NpgsqlParameter()
    End Function

    ''' <summary>Runs the command on the connection's ADODB connection; its rows, if any.</summary>
    Private Function Run(ByRef affected As Object) As ADODB.Recordset
        If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
        Dim cmd As New ADODB.Command With {.ActiveConnection = Connection.Ado, .CommandText = CommandText}
        For Each p As DbParameter In _parameters
            cmd.Parameters.Append(cmd.CreateParameter(p.ParameterName, Value:=p.Value))
        Next
        Connection.Ado.CommandTimeout = CommandTimeout
        Return cmd.Execute(affected)
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Dim rs = Run(Nothing)
        Return If(rs.State = ADODB.ObjectStateEnum.adStateOpen, OleDbDataAdapter.Table(rs), New DataTable()).CreateDataReader()
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Dim affected As Object = 0
        Run(affected)
        Return CInt(affected)
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Dim rs = Run(Nothing)
        If rs.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rs.EOF OrElse rs.Fields.Count = 0 Then Return Nothing
        Return rs.Fields(0).Value
    End Function

    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub
End Class

''' <summary>An OLE DB data adapter: fills from its SELECT on a connection string, or from an ADODB
''' Recordset's rows.</summary>
Public Class OleDbDataAdapter
    Inherits DbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(selectCommand As OleDbCommand)
        Me.SelectCommand = selectCommand
    End Sub

    Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
        SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
    End Sub

    Public Sub New(selectCommandText As String, selectConnectionString As String)
        SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
    End Sub

    Public Shadows Property SelectCommand As OleDbCommand
        Get
            Return CType(MyBase.SelectCommand, OleDbCommand)
        End Get
        Set(value As OleDbCommand)
            MyBase.SelectCommand = value
        End Set
    End Property

    ''' <summary>Adds or refreshes srcTable in the DataSet with the recordset's rows from the current one on.</summary>
    Public Overloads Function Fill(dataSet As DataSet, ADODBRecordSet As Object, srcTable As String) As Integer
        Return Fill(dataSet, srcTable, Reader(ADODBRecordSet), 0, 0)
    End Function

    Public Overloads Function Fill(dataTable As DataTable, ADODBRecordSet As Object) As Integer
        Return Fill(dataTable, Reader(ADODBRecordSet))
    End Function

    Private Shared Function Reader(ADODBRecordSet As Object) As IDataReader
        Dim rs = TryCast(ADODBRecordSet, ADODB.Recordset)
        If rs Is Nothing Then Throw New ArgumentException("Object is not an ADODB.RecordSet or an ADODB.Record.", NameOf(ADODBRecordSet))
        If rs.State <> ADODB.ObjectStateEnum.adStateOpen Then Return New DataTable().CreateDataReader()
        Return Table(rs).CreateDataReader()
    End Function

    ''' <summary>The recordset's columns (its names and types) and rows from the current one to the end.</summary>
    Friend Shared Function Table(rs As ADODB.Recordset) As DataTable
        Dim t As New DataTable
        For i = 0 To rs.Names.Count - 1
            Dim name = If(rs.Names(i) = "", "Column" & (i + 1), rs.Names(i))
            While t.Columns.Contains(name)
                name &= "1"
            End While
            t.Columns.Add(name, rs.Types(i))
        Next
        While Not rs.EOF
            Dim values(rs.Fields.Count - 1) As Object
            For i = 0 To values.Length - 1
                values(i) = rs.Fields(i).Value
            Next
            t.Rows.Add(values)
            rs.MoveNext()
        End While
        Return t
    End Function
End Class

''' <summary>The command builder: the program builds one over an adapter and writes its changes itself.</summary>
Public Class OleDbCommandBuilder
    Public Sub New()
    End Sub

    Public Sub New(adapter As OleDbDataAdapter)
        DataAdapter = adapter
    End Sub

    Public Property DataAdapter As OleDbDataAdapter
End Class

Namespace OleDb
    Public Class OleDbCommand
        Inherits Global.OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            MyBase.New(cmdText)
        End Sub

        Public Sub New(cmdText As String, connection As Global.OleDbConnection)
            MyBase.New(cmdText, connection)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits Global.OleDbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As Global.OleDbCommand)
            MyBase.New(selectCommand)
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As Global.OleDbConnection)
            MyBase.New(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            MyBase.New(selectCommandText, selectConnectionString)
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Inherits Global.OleDbCommandBuilder

        Public Sub New()
        End Sub

        Public Sub New(adapter As Global.OleDbDataAdapter)
            MyBase.New(adapter)
        End Sub
    End Class
End Namespace
