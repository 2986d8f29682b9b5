' Stand-in for ADODB.Command, Parameters and Parameter (Microsoft ActiveX Data Objects): a
' command text with ? markers run on PostgreSQL, each parameter bound in order. Values go as
' untyped text so that PostgreSQL reads them as the column or operator beside them needs.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Npgsql
Imports NpgsqlTypes

Namespace ADODB
    <ProgId("ADODB.Command")>
    Public Class Command
        Private _cn As Connection
        Public Property CommandText As String = ""
        ''' <summary>
        ''' The command type is stored but never read, so text marked adCmdStoredProc runs exactly
        ''' as written, unlike ADO, which turns a procedure name into a call with the parameters.
        ''' </summary>
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Property ActiveConnection As Object
            Get
                Return _cn
            End Get
            Set(value As Object)
                If TypeOf value Is Connection Then
                    _cn = DirectCast(value, Connection)
                ElseIf value Is Nothing Then
                    _cn = Nothing
                Else
                    _cn = New Connection
                    _cn.Open(CStr(value))
                End If
            End Set
        End Property

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput,
                                        Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ''' <summary>Runs the command; Parameters, when given as an array, replace the appended values in order.</summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            If _cn Is Nothing Then Throw Ado.Failure("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Dim values = Me.Parameters.List.Select(Function(p) p.Value).ToList()
            If TypeOf Parameters Is Array Then values = DirectCast(Parameters, Array).Cast(Of Object)().ToList()
            Dim rs As New Recordset
            RecordsAffected = rs.Load(_cn, CommandText, Bound(values))
            Return rs
        End Function

        ''' <summary>The values bound to the ? markers in order (Execute, and Recordset.Open of a command).</summary>
        Friend Function Bound(Optional values As List(Of Object) = Nothing) As List(Of NpgsqlParameter)
            If values Is Nothing Then values = Me.Parameters.List.Select(Function(p) p.Value).ToList()
            Dim ps As New List(Of NpgsqlParameter)
            For i = 0 To values.Count - 1
                ps.Add(New NpgsqlParameter("p" & i, NpgsqlDbType.Unknown) With {.Value = AsText(values(i))})
            Next
            Return ps
        End Function

        Private Shared Function AsText(v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            If TypeOf v Is DateTime Then Return DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(CBool(v), "true", "false")
            If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return CStr(v)
        End Function
    End Class

    Public Class Parameters
        Friend ReadOnly List As New List(Of Parameter)

        Public Sub Append(Item As Parameter)
            List.Add(Item)
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        ''' <summary>
        ''' Direction, Type and Size are kept, but Bound reads only Value, so an output or
        ''' return-value parameter never receives a value after Execute, unlike ADO.
        ''' </summary>
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object
    End Class
End Namespace
