' Stand-in for ADODB.Connection (Microsoft ActiveX Data Objects): the program's SQL Server
' connection, here a PostgreSQL connection through Npgsql. The SQLOLEDB connection string's
' Data Source (host[,port]), Initial Catalog, User ID and Password pick the server; every command
' passes through TSql.Rewrite.
Imports System.Runtime.InteropServices
Imports Npgsql

Namespace ADODB
    <ProgId("ADODB.Connection")>
    Public Class Connection
        Public Property ConnectionString As String = ""
        Public Property ConnectionTimeout As Integer = 15
        Public Property CommandTimeout As Integer = 30
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Friend Npg As NpgsqlConnection
        Friend Tx As NpgsqlTransaction

        Public ReadOnly Property State As Integer
            Get
                Return If(Npg IsNot Nothing AndAlso Npg.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ''' <summary>The database the connection opened (the connection string's Initial Catalog).</summary>
        Public ReadOnly Property DefaultDatabase As String
            Get
                Return If(Npg IsNot Nothing, Npg.Database, "")
            End Get
        End Property

        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If State = ObjectStateEnum.adStateOpen Then Throw Ado.Failure("Operation is not allowed when the object is open.")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim cs = Me.ConnectionString
            If UserID <> "" Then cs &= ";User ID=" & UserID
            If Password <> "" Then cs &= ";Password=" & Password
            Dim c As New NpgsqlConnection(TSql.MapConnectionString(cs, ConnectionTimeout))
            Try
                Try
                    c.Open()
                Catch ex As NpgsqlException When ex.Message.StartsWith("The connection pool has been exhausted")
                    ' COM closes a connection with its last reference: those that nobody closed and
                    ' nothing holds go back to the pool (Finalize), and the open is tried again.
                    GC.Collect() : GC.WaitForPendingFinalizers()
                    c.Open()
                End Try
            Catch ex As Exception
                c.Dispose()
                Throw Ado.Failure(ex.Message, ex)
            End Try
            If Npg IsNot Nothing Then Npg.Dispose()
            Tx = Nothing
            Npg = c
        End Sub

        Public Sub Close()
            If State <> ObjectStateEnum.adStateOpen Then Throw Ado.Failure("Operation is not allowed when the object is closed.")
            Tx = Nothing
            Npg.Dispose()
            Npg = Nothing
        End Sub

        Protected Overrides Sub Finalize()
            Try
                If Npg IsNot Nothing AndAlso Not Environment.HasShutdownStarted Then Npg.Dispose()
            Catch
            End Try
        End Sub

        ''' <summary>Runs a command; a query's rows come back as an open client-side Recordset.</summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            RecordsAffected = rs.Load(Me, CommandText, Nothing)
            Return rs
        End Function

        Public Function BeginTrans() As Integer
            If State <> ObjectStateEnum.adStateOpen Then Throw Ado.Failure("Operation is not allowed when the object is closed.")
            Tx = Npg.BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            If Tx Is Nothing Then Throw Ado.Failure("No transaction is active.")
            Tx.Commit() : Tx = Nothing
        End Sub

        Public Sub RollbackTrans()
            If Tx Is Nothing Then Throw Ado.Failure("No transaction is active.")
            Tx.Rollback() : Tx = Nothing
        End Sub

        ''' <summary>A command on this connection. Inside a transaction each command runs under a
        ''' savepoint, so that a failed one leaves the transaction usable, as SQL Server does.</summary>
        Friend Function Run(Of T)(sql As String, params As IEnumerable(Of NpgsqlParameter), timeout As Integer, work As Func(Of NpgsqlCommand, T)) As T
            If State <> ObjectStateEnum.adStateOpen Then Throw Ado.Failure("Operation is not allowed when the object is closed.")
            Using cmd As New NpgsqlCommand(sql, Npg, Tx)
                cmd.CommandTimeout = timeout
                If params IsNot Nothing Then
                    For Each p In params : cmd.Parameters.Add(p) : Next
                End If
                If Tx Is Nothing Then
                    Try
                        Return Unindo(cmd, work)
                    Catch ex As NpgsqlException
                        Throw Failure(ex)
                    End Try
                End If
                Tx.Save("ado")
                Try
                    Dim r = Unindo(cmd, work)
                    Tx.Release("ado")
                    Return r
                Catch ex As PostgresException When State = ObjectStateEnum.adStateOpen
                    Tx.Rollback("ado")
                    Throw Failure(ex)
                Catch ex As NpgsqlException
                    Throw Failure(ex)
                End Try
            End Using
        End Function

        ''' <summary>Runs the command; where PostgreSQL matches no type for a UNION's column (integer and
        ''' text), the later branch's expression is converted to the earlier branches' type and the command
        ''' runs again, as SQL Server converts such a column by itself. The error's position is in the text
        ''' as written only for a command without parameters.</summary>
        Private Function Unindo(Of T)(cmd As NpgsqlCommand, work As Func(Of NpgsqlCommand, T)) As T
            Do
                Try
                    Return work(cmd)
                Catch ex As PostgresException When ex.SqlState = "42804" AndAlso ex.Position > 0 AndAlso cmd.Parameters.Count = 0
                    Dim sql = TSql.UnionType(cmd.CommandText, ex.MessageText, ex.Position - 1)
                    If sql Is Nothing Then Throw
                    If Tx IsNot Nothing Then Tx.Rollback("ado")
                    cmd.CommandText = sql
                End Try
            Loop
        End Function

        ''' <summary>The server's message; where the link to the server broke, SQLOLEDB's text, which
        ''' the program's error handling answers by reopening the connection.</summary>
        Private Function Failure(ex As NpgsqlException) As COMException
            If State <> ObjectStateEnum.adStateOpen Then Return Ado.Failure("Erro geral de rede. Verifique a documentação da rede.", ex)
            Return Ado.Failure(If(TryCast(ex, PostgresException)?.MessageText, ex.Message), ex)
        End Function
    End Class

    ''' <summary>ADO's errors reach the program as COM exceptions carrying the provider's text.</summary>
    Friend Module Ado
        Friend Function Failure(message As String, Optional inner As Exception = Nothing) As COMException
            Return New COMException(message, inner)
        End Function
    End Module
End Namespace
