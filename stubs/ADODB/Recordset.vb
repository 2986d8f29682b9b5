' Stand-in for ADODB.Recordset, Fields and Field (Microsoft ActiveX Data Objects): a client-side
' recordset over PostgreSQL. Open reads all rows of the query; AddNew/Update/Delete write the row
' back to the one table the SELECT names (INSERT ... RETURNING, UPDATE/DELETE by primary key, a
' view's by its base table's, or by all original values where there is none). Filter and Find take ADO's criteria.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.CompilerServices
Imports Npgsql

Namespace ADODB
    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Private Const NoRecord = "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."
        Private Shared ReadOnly Keys As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

        Friend Class Row
            Friend Values() As Object
            Friend Original() As Object
            Friend Changed() As Boolean
        End Class

        Private _cn As Connection
        Private _source As String = ""
        Friend Names As New List(Of String)
        Private _pgNames As New List(Of String)
        ' The table each column is read from (its OID, 0 for a computed column), and the one a joined row is written to.
        Private ReadOnly _tables As New List(Of UInteger)
        Private _table As UInteger
        Friend Types As New List(Of Type)
        Private ReadOnly _index As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private _all As New List(Of Row)
        Private _view As New List(Of Row)
        Private _pos As Integer
        Private _open As Boolean
        Private _filter As Object = ""
        Private _fields As Fields
        Private _beforeAdd As Integer

        ''' <summary>
        ''' Stored only: every recordset here is client-side, with all rows read into memory at
        ''' Open, whereas ADO's default server-side cursor fetches rows as it moves.
        ''' </summary>
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        Public Property ActiveConnection As Object
            Get
                Return _cn
            End Get
            Set(value As Object)
                _cn = ToConnection(value)
            End Set
        End Property

        Private Shared Function ToConnection(value As Object) As Connection
            If value Is Nothing OrElse TypeOf value Is System.Reflection.Missing OrElse IsDBNull(value) Then Return Nothing
            If TypeOf value Is Connection Then Return DirectCast(value, Connection)
            Dim c As New Connection
            c.Open(CStr(value))
            Return c
        End Function

        ''' <summary>
        ''' Read-only here and set only by Load; in ADO, Source can also be assigned while the
        ''' recordset is closed. Open without a Source argument reruns the last query.
        ''' </summary>
        Public ReadOnly Property Source As String
            Get
                Return _source
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(_open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                If _fields Is Nothing Then _fields = New Fields(Me)
                Return _fields
            End Get
        End Property

        ''' <summary>rs("name") and rs!name: the field, as Fields("name"), typed Object as in ADO's
        ''' interop so that rs!name also stands for its value (see Field's IConvertible);
        ''' rs!name = x sets the field's value, as ADO's default member does under late binding.</summary>
        Default Public Property Item(Index As Object) As Object
            Get
                Return Fields(Index)
            End Get
            Set(value As Object)
                Fields(Index).Value = If(TypeOf value Is Field, DirectCast(value, Field).Value, value)
            End Set
        End Property

        ''' <summary>
        ''' Always the exact count of rows the Filter shows, even for a forward-only cursor, where
        ''' ADO returns -1.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                MustBeOpen()
                Return _view.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                MustBeOpen()
                Return _pos >= _view.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                MustBeOpen()
                Return _view.Count = 0 OrElse _pos < 0
            End Get
        End Property

        ''' <summary>1-based position of the current record (-2 before the first, -3 after the last).</summary>
        Public ReadOnly Property AbsolutePosition As Integer
            Get
                MustBeOpen()
                If _view.Count = 0 OrElse _pos < 0 Then Return -2
                If _pos >= _view.Count Then Return -3
                Return _pos + 1
            End Get
        End Property

        ''' <summary>adEditAdd for a row from AddNew not yet written, adEditInProgress for a changed one.</summary>
        Public ReadOnly Property EditMode As EditModeEnum
            Get
                MustBeOpen()
                If _pos < 0 OrElse _pos >= _view.Count Then Return EditModeEnum.adEditNone
                If _view(_pos).Original Is Nothing Then Return EditModeEnum.adEditAdd
                Return If(_view(_pos).Changed.Contains(True), EditModeEnum.adEditInProgress, EditModeEnum.adEditNone)
            End Get
        End Property

        ''' <summary>
        ''' CursorType and LockType are ignored, so rows can always be changed and written back,
        ''' even under adLockReadOnly, where ADO refuses AddNew, Update and Delete. Options is
        ''' ignored too, so a bare table name given with adCmdTable runs as SQL text rather than
        ''' reading the whole table.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified,
                        Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            If _open Then Throw Ado.Failure("Operation is not allowed when the object is open.")
            Dim cn = ToConnection(ActiveConnection)
            If cn Is Nothing AndAlso TypeOf Source Is Command Then cn = TryCast(DirectCast(Source, Command).ActiveConnection, Connection)
            If cn IsNot Nothing Then _cn = cn
            If _cn Is Nothing OrElse _cn.State <> ObjectStateEnum.adStateOpen Then Throw Ado.Failure("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Dim sql As String = _source
            Dim params As List(Of NpgsqlParameter) = Nothing
            If TypeOf Source Is Command Then
                sql = DirectCast(Source, Command).CommandText
                params = DirectCast(Source, Command).Bound()
            ElseIf Source IsNot Nothing AndAlso Not TypeOf Source Is System.Reflection.Missing Then
                sql = CStr(Source)
            End If
            Load(_cn, sql, params)
        End Sub

        ''' <summary>Runs sql on cn; rows, if the command returns any, open this recordset. Returns the records affected.</summary>
        Friend Function Load(cn As Connection, sql As String, params As List(Of NpgsqlParameter)) As Integer
            _cn = cn
            _source = sql
            Dim spelled As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(sql, "[A-Za-z_][A-Za-z0-9_]*")
                If Not spelled.ContainsKey(m.Value) Then spelled(m.Value) = m.Value
                ' PostgreSQL cuts names at 63 characters: a longer one is given back whole.
                If m.Value.Length > 63 AndAlso Not spelled.ContainsKey(m.Value.Substring(0, 63)) Then spelled(m.Value.Substring(0, 63)) = m.Value
            Next
            Return cn.Run(TSql.Rewrite(sql), params, cn.CommandTimeout,
                Function(cmd)
                    Using r = cmd.ExecuteReader()
                        ' Result sets without columns, such as the counts of INSERT or UPDATE
                        ' statements ahead of a SELECT, are skipped to reach the first rows. Under
                        ' SQLOLEDB without SET NOCOUNT ON, ADO gives back a closed recordset for
                        ' the first count instead.
                        While r.FieldCount = 0 AndAlso r.NextResult()
                        End While
                        If r.FieldCount > 0 Then
                            Names.Clear() : _pgNames.Clear() : Types.Clear() : _index.Clear() : _all.Clear() : _tables.Clear()
                            _tables.AddRange(DirectCast(r, Npgsql.NpgsqlDataReader).GetColumnSchema().Select(Function(c) c.TableOID))
                            For i = 0 To r.FieldCount - 1
                                Dim n = r.GetName(i)
                                _pgNames.Add(n)
                                ' PostgreSQL folds names to lower case: give back the SQL's own spelling.
                                If n = "?column?" Then
                                    n = ""
                                ElseIf n = n.ToLowerInvariant() Then
                                    n = If(spelled.ContainsKey(n), spelled(n), n.ToUpperInvariant())
                                End If
                                Names.Add(n)
                                Types.Add(r.GetFieldType(i))
                                If Not _index.ContainsKey(n) Then _index(n) = i
                            Next
                            While r.Read()
                                Dim v(r.FieldCount - 1) As Object
                                For i = 0 To r.FieldCount - 1
                                    Try
                                        v(i) = r.GetValue(i)
                                    Catch ex As OverflowException
                                        v(i) = r.GetDouble(i)
                                    End Try
                                Next
                                _all.Add(New Row With {.Values = v, .Original = CType(v.Clone(), Object()), .Changed = New Boolean(v.Length - 1) {}})
                            End While
                            _fields = New Fields(Me)
                            _open = True
                            _filter = ""
                            _view = New List(Of Row)(_all)
                            _pos = 0
                        End If
                        ' Any later result sets are read past and dropped, unlike ADO, whose
                        ' NextRecordset reaches them.
                        While r.NextResult()
                        End While
                        Return Math.Max(r.RecordsAffected, 0)
                    End Using
                End Function)
        End Function

        ''' <summary>
        ''' Pending changes, including a row from AddNew not yet written, are dropped without error;
        ''' ADO raises an error when Close is called during an edit and asks for Update or
        ''' CancelUpdate first.
        ''' </summary>
        Public Sub Close()
            MustBeOpen()
            _open = False
            _all.Clear()
            _view.Clear()
        End Sub

        Public Sub Requery(Optional Options As Integer = -1)
            MustBeOpen()
            Flush()
            Dim f = _filter
            _open = False
            Load(_cn, _source, Nothing)
            If Not String.IsNullOrEmpty(CStr(f)) AndAlso CStr(f) <> "0" Then Filter = f
        End Sub

        ''' <summary>
        ''' On an empty recordset, MoveFirst and MoveLast raise no error here, unlike ADO. MoveLast
        ''' then leaves _pos at -1, so BOF is True but EOF is False.
        ''' </summary>
        Public Sub MoveFirst()
            MustBeOpen() : Flush()
            _pos = 0
        End Sub

        Public Sub MoveLast()
            MustBeOpen() : Flush()
            _pos = _view.Count - 1
        End Sub

        Public Sub MoveNext()
            MustBeOpen()
            If _pos >= _view.Count Then Throw Ado.Failure(NoRecord)
            Flush()
            _pos += 1
        End Sub

        ''' <summary>Rows whose values satisfy ADO criteria ("CD_X = 5 AND DS_Y LIKE 'A*'"), as DataTable.Select reads them.</summary>
        Private Function Matching(criteria As String, rows As List(Of Row)) As HashSet(Of Row)
            Dim t As New DataTable
            For i = 0 To Names.Count - 1
                Dim ty = Types(i)
                t.Columns.Add(If(Names(i) = "" OrElse t.Columns.Contains(Names(i)), "__c" & i, Names(i)),
                              If(ty.IsPrimitive OrElse ty Is GetType(String) OrElse ty Is GetType(Decimal) OrElse ty Is GetType(DateTime), ty, GetType(Object)))
            Next
            For Each r In rows
                t.Rows.Add(r.Values.Select(Function(v) If(v Is Nothing, DBNull.Value, v)).ToArray())
            Next
            Dim found As New HashSet(Of Row)
            For Each dr In t.Select(criteria)
                found.Add(rows(t.Rows.IndexOf(dr)))
            Next
            Return found
        End Function

        ''' <summary>Shows only the rows that satisfy the criteria; "" or 0 shows them all again.</summary>
        Public Property Filter As Object
            Get
                Return _filter
            End Get
            Set(value As Object)
                MustBeOpen() : Flush()
                ' Only a criteria string, "" or 0 is understood. ADO's FilterGroupEnum constants
                ' and bookmark arrays have no meaning here, and a nonzero constant reaches
                ' DataTable.Select as criteria text.
                _filter = If(value, "")
                Dim c = CStr(_filter)
                If c = "" OrElse c = "0" Then
                    _view = New List(Of Row)(_all)
                Else
                    Dim found = Matching(c, _all)
                    _view = _all.Where(Function(r) found.Contains(r)).ToList()
                End If
                _pos = 0
            End Set
        End Property

        ''' <summary>Moves to the first row from the current one on that satisfies the criteria, or to EOF.</summary>
        Public Sub Find(Criteria As String, Optional SkipRecords As Integer = 0, Optional SearchDirection As Integer = 1, Optional Start As Object = Nothing)
            ' SearchDirection is ignored, so adSearchBackward still scans forward, and Start
            ' counts only as 1 (first row). The criteria may also join several columns with AND or
            ' OR, which ADO's Find rejects, since it takes a single column.
            MustBeOpen() : Flush()
            If Start IsNot Nothing AndAlso Not TypeOf Start Is System.Reflection.Missing AndAlso CInt(Start) = 1 Then _pos = 0
            Dim found = Matching(Criteria, _view)
            Dim i = Math.Max(0, _pos + SkipRecords)
            While i < _view.Count AndAlso Not found.Contains(_view(i))
                i += 1
            End While
            _pos = i
        End Sub

        ''' <summary>
        ''' Given FieldList and Values, the row is only filled and stays pending until Update or a
        ''' move. ADO in immediate mode writes such a row at once and leaves EditMode at adEditNone.
        ''' </summary>
        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            MustBeOpen() : Flush()
            Dim n = Names.Count
            Dim v(n - 1) As Object
            For i = 0 To n - 1 : v(i) = DBNull.Value : Next
            Dim r As New Row With {.Values = v, .Original = Nothing, .Changed = New Boolean(n - 1) {}}
            _all.Add(r)
            _view.Add(r)
            _beforeAdd = _pos
            _pos = _view.Count - 1
            Assign(FieldList, Values)
        End Sub

        Private Sub Assign(FieldList As Object, Values As Object)
            If FieldList Is Nothing OrElse TypeOf FieldList Is System.Reflection.Missing Then Return
            If TypeOf FieldList Is Array Then
                For i = 0 To DirectCast(FieldList, Array).Length - 1
                    Fields(DirectCast(FieldList, Array).GetValue(i)).Value = DirectCast(Values, Array).GetValue(i)
                Next
            Else
                Fields(FieldList).Value = Values
            End If
        End Sub

        Public Sub CancelUpdate()
            MustBeOpen()
            Dim r = Current()
            If r.Original Is Nothing Then
                _all.Remove(r) : _view.Remove(r)
                _pos = _beforeAdd
            Else
                r.Values = CType(r.Original.Clone(), Object())
                r.Changed = New Boolean(r.Values.Length - 1) {}
            End If
        End Sub

        ''' <summary>Writes the current row: INSERT for a row from AddNew, UPDATE for a changed one.</summary>
        Public Sub Update(Optional Fields As Object = Nothing, Optional Values As Object = Nothing)
            MustBeOpen()
            Assign(Fields, Values)
            Dim r = Current()
            Dim table = BaseTable()
            Dim ps As New List(Of NpgsqlParameter)
            If r.Original Is Nothing Then
                Dim cols As New List(Of String)
                For i = 0 To Names.Count - 1
                    If r.Changed(i) Then
                        cols.Add("""" & _pgNames(i) & """")
                        ps.Add(New NpgsqlParameter("v" & ps.Count, r.Values(i)))
                    End If
                Next
                Dim sql = "INSERT INTO " & table & If(cols.Count = 0, " DEFAULT VALUES",
                          " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", ps.Select(Function(p) "@" & p.ParameterName)) & ")") & " RETURNING *"
                _cn.Run(sql, ps, _cn.CommandTimeout, Function(cmd)
                                                         Using rd = cmd.ExecuteReader()
                                                             If rd.Read() Then
                                                                 For i = 0 To rd.FieldCount - 1
                                                                     Dim k = _pgNames.IndexOf(rd.GetName(i))
                                                                     If k >= 0 Then r.Values(k) = rd.GetValue(i)
                                                                 Next
                                                             End If
                                                         End Using
                                                         Return 0
                                                     End Function)
            ElseIf r.Changed.Contains(True) Then
                Dim sets As New List(Of String)
                For i = 0 To Names.Count - 1
                    If r.Changed(i) Then
                        ps.Add(New NpgsqlParameter("v" & ps.Count, r.Values(i)))
                        sets.Add("""" & _pgNames(i) & """ = @v" & (ps.Count - 1))
                    End If
                Next
                Dim n = _cn.Run("UPDATE " & table & " SET " & String.Join(", ", sets) & " WHERE " & KeyCondition(table, r, ps), ps, _cn.CommandTimeout,
                                Function(cmd) cmd.ExecuteNonQuery())
                If n = 0 Then Throw Ado.Failure("Row cannot be located for updating. Some values may have been changed since it was last read.")
            End If
            r.Original = CType(r.Values.Clone(), Object())
            r.Changed = New Boolean(r.Values.Length - 1) {}
        End Sub

        ''' <summary>Deletes the current row from its table; the cursor stays on the row that follows it.</summary>
        Public Sub Delete(Optional AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            ' AffectRecords is ignored: only the current row is deleted, even with adAffectGroup,
            ' which in ADO deletes every row the Filter shows.
            MustBeOpen()
            Dim r = Current()
            If r.Original IsNot Nothing Then
                Dim table = BaseTable()
                Dim ps As New List(Of NpgsqlParameter)
                _cn.Run("DELETE FROM " & table & " WHERE " & KeyCondition(table, r, ps), ps, _cn.CommandTimeout, Function(cmd) cmd.ExecuteNonQuery())
            End If
            _all.Remove(r)
            _view.Remove(r)
            ' The cursor steps back to the row before the deleted one (BOF if it was the first),
            ' so MoveNext lands on the following row as in ADO. But a field read before moving
            ' gives that earlier row's values, whereas ADO keeps the deleted row current and
            ' raises an error on reading it.
            _pos -= 1
        End Sub

        ''' <summary>The one table a plain SELECT reads, which Update and Delete write to; of a joined
        ''' SELECT, the one table the changed columns are read from, as ADO finds each field's base table.</summary>
        Private Function BaseTable() As String
            _table = 0
            If Regex.IsMatch(_source, "\bJOIN\b", RegexOptions.IgnoreCase) AndAlso _pos >= 0 AndAlso _pos < _view.Count Then
                Dim Changed = Enumerable.Range(0, _tables.Count).Where(Function(i) _view(_pos).Changed(i)).Select(Function(i) _tables(i)).Distinct().ToList()
                If Changed.Count = 1 AndAlso Changed(0) <> 0UI Then
                    _table = Changed(0)
                    Return _cn.Run("SELECT @o::oid::regclass::text", {New NpgsqlParameter("o", CLng(_table))}, _cn.CommandTimeout, Function(cmd) CStr(cmd.ExecuteScalar()))
                End If
            End If
            Dim m = Regex.Match(TSql.Rewrite(_source), "^\s*SELECT\s.+?\sFROM\s+([\w.""]+)(\s+(AS\s+)?(?!WHERE\b|ORDER\b|GROUP\b)\w+)?\s*(WHERE\b|ORDER\b|GROUP\b|;|$)",
                                RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success OrElse Regex.IsMatch(_source, "\bJOIN\b", RegexOptions.IgnoreCase) Then Throw Ado.Failure("Insufficient base table information for updating or refreshing.")
            Return m.Groups(1).Value
        End Function

        ''' <summary>WHERE text that finds the row by its original values: the primary key's columns (a
        ''' view's base table's), or every column but floating ones where there is no primary key.</summary>
        Private Function KeyCondition(table As String, r As Row, ps As List(Of NpgsqlParameter)) As String
            Dim key As List(Of String) = Nothing
            If Not Keys.TryGetValue(table, key) Then
                key = _cn.Run("SELECT a.attname FROM pg_index i JOIN pg_attribute a ON a.attrelid = i.indrelid AND a.attnum = ANY(i.indkey) " &
                              "WHERE i.indrelid = to_regclass(@t) AND i.indisprimary", {New NpgsqlParameter("t", table)}, _cn.CommandTimeout,
                              Function(cmd)
                                  Dim l As New List(Of String)
                                  Using rd = cmd.ExecuteReader()
                                      While rd.Read() : l.Add(rd.GetString(0)) : End While
                                  End Using
                                  Return l
                              End Function)
                ' A view's row is found by the key of the table its columns are read from, as ADO
                ' finds a view's base table.
                Dim View = If(key.Count > 0, Nothing, _cn.Run("SELECT pg_get_viewdef(to_regclass(@t))", {New NpgsqlParameter("t", table)}, _cn.CommandTimeout, Function(cmd) cmd.ExecuteScalar()))
                If TypeOf View Is String Then
                    key = _cn.Run(CStr(View), Nothing, _cn.CommandTimeout,
                                  Function(cmd)
                                      Using rd = cmd.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
                                          Return rd.GetColumnSchema().Where(Function(c) c.IsKey.GetValueOrDefault()).Select(Function(c) c.ColumnName).ToList()
                                      End Using
                                  End Function)
                End If
                Keys(table) = key
            End If
            Dim own = Enumerable.Range(0, Names.Count).Where(Function(i) _table = 0UI OrElse _tables(i) = _table).ToList()
            ' Where a key is found, only the key's original values locate the row, so a change
            ' another user made to the updated columns goes unseen. ADO's default Update Criteria
            ' (adCriteriaUpdCols) also compares the changed columns' original values.
            Dim cols = own.Where(Function(i) If(key.Count > 0 AndAlso key.All(Function(k) own.Any(Function(j) _pgNames(j) = k)),
                                               key.Contains(_pgNames(i)),
                                               Types(i) IsNot GetType(Double) AndAlso Types(i) IsNot GetType(Single) AndAlso Types(i) IsNot GetType(Byte()))).ToList()
            If cols.Count = 0 Then
                ' Only a binary column read (SELECT IM_XML ... WHERE CD_ID = n): the row is the one the
                ' SELECT's own condition finds, as ADO finds it by the key it reads alongside.
                Dim w = Regex.Match(TSql.Rewrite(_source), "\sWHERE\s(.+?)(\sORDER\s+BY\b|\sGROUP\s+BY\b|;|$)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If Not w.Success OrElse w.Groups(1).Value.Contains("@p") Then Throw Ado.Failure("Insufficient key column information for updating or refreshing.")
                Return "(" & w.Groups(1).Value & ")"
            End If
            Return String.Join(" AND ", cols.Select(Function(i)
                                                        If IsDBNull(r.Original(i)) Then Return """" & _pgNames(i) & """ IS NULL"
                                                        ps.Add(New NpgsqlParameter("k" & ps.Count, r.Original(i)))
                                                        Return """" & _pgNames(i) & """ = @k" & (ps.Count - 1)
                                                    End Function))
        End Function

        ''' <summary>Moving off a row from AddNew or with changed fields saves it first, as ADO does.</summary>
        Private Sub Flush()
            If _open AndAlso _pos >= 0 AndAlso _pos < _view.Count Then
                Dim r = _view(_pos)
                If r.Original Is Nothing OrElse r.Changed.Contains(True) Then Update()
            End If
        End Sub

        Private Sub MustBeOpen()
            If Not _open Then Throw Ado.Failure("Operation is not allowed when the object is closed.")
        End Sub

        Private Function Current() As Row
            MustBeOpen()
            If _pos < 0 OrElse _pos >= _view.Count Then Throw Ado.Failure(NoRecord)
            Return _view(_pos)
        End Function

        Friend Function Ordinal(name As String) As Integer
            Dim i As Integer
            If _index.TryGetValue(name, i) Then Return i
            ' PostgreSQL cuts names at 63 characters.
            Dim low = name.ToLowerInvariant()
            i = _pgNames.IndexOf(If(low.Length > 63, low.Substring(0, 63), low))
            If i < 0 Then Throw Ado.Failure("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            Return i
        End Function

        Friend Function GetValue(i As Integer) As Object
            Return Current().Values(i)
        End Function

        ''' <summary>Sets a field of the current row, converted to the column's type as ADO does.</summary>
        Friend Sub SetValue(i As Integer, value As Object)
            Dim r = Current()
            Dim t = Types(i)
            If value Is Nothing OrElse IsDBNull(value) Then
                value = DBNull.Value
            ElseIf Not t.IsInstanceOfType(value) Then
                Try
                    Select Case Type.GetTypeCode(t)
                        Case TypeCode.Boolean : value = CBool(value)
                        Case TypeCode.Int16 : value = CShort(value)
                        Case TypeCode.Int32 : value = CInt(value)
                        Case TypeCode.Int64 : value = CLng(value)
                        Case TypeCode.Decimal : value = CDec(Number(value))
                        Case TypeCode.Double : value = CDbl(Number(value))
                        Case TypeCode.Single : value = CSng(Number(value))
                        Case TypeCode.DateTime : value = CDate(value)
                        ' Bytes into a text column are read as their text, as SQL Server converts varbinary to varchar.
                        Case TypeCode.String : value = If(TypeOf value Is Byte(), Text.Encoding.UTF8.GetString(DirectCast(value, Byte())), CStr(value))
                    End Select
                Catch ex As Exception
                    Throw Ado.Failure("Multiple-step operation generated errors. Check each status value.", ex)
                End Try
            End If
            r.Values(i) = value
            r.Changed(i) = True
        End Sub

        ''' <summary>A text such as "150.25", which the program writes with '.' as the decimal mark,
        ''' is the number it spells; any other value converts under the current culture.</summary>
        Private Shared Function Number(value As Object) As Object
            Dim d As Decimal
            If TypeOf value Is String AndAlso Decimal.TryParse(CStr(value).Trim(), Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint,
                                                                Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return value
        End Function
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    ''' <summary>The columns of a Recordset, by name (any case) or ordinal.</summary>
    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _rs As Recordset
        Private ReadOnly _list As New List(Of Field)

        Friend Sub New(rs As Recordset)
            _rs = rs
            For i = 0 To rs.Names.Count - 1
                _list.Add(New Field(rs, i))
            Next
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then Return _list(_rs.Ordinal(CStr(Index)))
                Dim i = CInt(Index)
                If i < 0 OrElse i >= _list.Count Then Throw Ado.Failure("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return _list(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>One column of a Recordset; Value reads and writes the current row. Where the
    ''' field itself is converted or compared (rs!name = 1), its Value is used, as COM's default
    ''' member is.</summary>
    Public Class Field
        Implements IConvertible, IFormattable
        Private ReadOnly _rs As Recordset
        Private ReadOnly _i As Integer

        Friend Sub New(rs As Recordset, i As Integer)
            _rs = rs
            _i = i
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _rs.Names(_i)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _rs.GetValue(_i)
            End Get
            Set(value As Object)
                _rs.SetValue(_i, value)
            End Set
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                ' Only the .NET type is mapped, so every Decimal column reports adNumeric and
                ' every DateTime adDBTimeStamp, and no column reports adCurrency or adChar,
                ' whatever its declared type.
                Select Case System.Type.GetTypeCode(_rs.Types(_i))
                    Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                    Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                    Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                    Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
                    Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                    Case TypeCode.Double : Return DataTypeEnum.adDouble
                    Case TypeCode.Single : Return DataTypeEnum.adSingle
                    Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
                    Case TypeCode.String : Return DataTypeEnum.adVarWChar
                End Select
                Return If(_rs.Types(_i) Is GetType(Byte()), DataTypeEnum.adVarBinary, DataTypeEnum.adVariant)
            End Get
        End Property
        ' The program's late-bound rs!name = 1, rs!a * rs!b, "x" & rs!name: each works on the values.
        Private Shared Function V(x As Object) As Object
            Return If(TypeOf x Is Field, DirectCast(x, Field).Value, x)
        End Function

        Public Shared Operator =(a As Field, b As Object) As Object
            Return Operators.CompareObjectEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator =(a As Object, b As Field) As Object
            Return Operators.CompareObjectEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator =(a As Field, b As Field) As Object
            Return Operators.CompareObjectEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <>(a As Field, b As Object) As Object
            Return Operators.CompareObjectNotEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <>(a As Object, b As Field) As Object
            Return Operators.CompareObjectNotEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <>(a As Field, b As Field) As Object
            Return Operators.CompareObjectNotEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <(a As Field, b As Object) As Object
            Return Operators.CompareObjectLess(V(a), V(b), False)
        End Operator

        Public Shared Operator <(a As Object, b As Field) As Object
            Return Operators.CompareObjectLess(V(a), V(b), False)
        End Operator

        Public Shared Operator <(a As Field, b As Field) As Object
            Return Operators.CompareObjectLess(V(a), V(b), False)
        End Operator

        Public Shared Operator >(a As Field, b As Object) As Object
            Return Operators.CompareObjectGreater(V(a), V(b), False)
        End Operator

        Public Shared Operator >(a As Object, b As Field) As Object
            Return Operators.CompareObjectGreater(V(a), V(b), False)
        End Operator

        Public Shared Operator >(a As Field, b As Field) As Object
            Return Operators.CompareObjectGreater(V(a), V(b), False)
        End Operator

        Public Shared Operator <=(a As Field, b As Object) As Object
            Return Operators.CompareObjectLessEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <=(a As Object, b As Field) As Object
            Return Operators.CompareObjectLessEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator <=(a As Field, b As Field) As Object
            Return Operators.CompareObjectLessEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator >=(a As Field, b As Object) As Object
            Return Operators.CompareObjectGreaterEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator >=(a As Object, b As Field) As Object
            Return Operators.CompareObjectGreaterEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator >=(a As Field, b As Field) As Object
            Return Operators.CompareObjectGreaterEqual(V(a), V(b), False)
        End Operator

        Public Shared Operator +(a As Field, b As Object) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator

        Public Shared Operator +(a As Object, b As Field) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator

        Public Shared Operator +(a As Field, b As Field) As Object
            Return Operators.AddObject(V(a), V(b))
        End Operator

        Public Shared Operator -(a As Field, b As Object) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator

        Public Shared Operator -(a As Object, b As Field) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator

        Public Shared Operator -(a As Field, b As Field) As Object
            Return Operators.SubtractObject(V(a), V(b))
        End Operator

        Public Shared Operator *(a As Field, b As Object) As Object
            Return Operators.MultiplyObject(V(a), V(b))
        End Operator

        Public Shared Operator *(a As Object, b As Field) As Object
            Return Operators.MultiplyObject(V(a), V(b))
        End Operator

        Public Shared Operator *(a As Field, b As Field) As Object
            Return Operators.MultiplyObject(V(a), V(b))
        End Operator

        Public Shared Operator /(a As Field, b As Object) As Object
            Return Operators.DivideObject(V(a), V(b))
        End Operator

        Public Shared Operator /(a As Object, b As Field) As Object
            Return Operators.DivideObject(V(a), V(b))
        End Operator

        Public Shared Operator /(a As Field, b As Field) As Object
            Return Operators.DivideObject(V(a), V(b))
        End Operator

        Public Shared Operator &(a As Field, b As Object) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator

        Public Shared Operator &(a As Object, b As Field) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator

        Public Shared Operator &(a As Field, b As Field) As Object
            Return Operators.ConcatenateObject(V(a), V(b))
        End Operator

        Private ReadOnly Property Conv As IConvertible
            Get
                Return If(TryCast(Value, IConvertible), DBNull.Value)
            End Get
        End Property

        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return Conv.GetTypeCode()
        End Function

        Public Function ToBoolean(provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Conv.ToBoolean(provider)
        End Function

        Public Function ToChar(provider As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Conv.ToChar(provider)
        End Function

        Public Function ToSByte(provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Conv.ToSByte(provider)
        End Function

        Public Function ToByte(provider As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Conv.ToByte(provider)
        End Function

        Public Function ToInt16(provider As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Conv.ToInt16(provider)
        End Function

        Public Function ToUInt16(provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Conv.ToUInt16(provider)
        End Function

        Public Function ToInt32(provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Conv.ToInt32(provider)
        End Function

        Public Function ToUInt32(provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Conv.ToUInt32(provider)
        End Function

        Public Function ToInt64(provider As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Conv.ToInt64(provider)
        End Function

        Public Function ToUInt64(provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Conv.ToUInt64(provider)
        End Function

        Public Function ToSingle(provider As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Conv.ToSingle(provider)
        End Function

        Public Function ToDouble(provider As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Conv.ToDouble(provider)
        End Function

        Public Function ToDecimal(provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Conv.ToDecimal(provider)
        End Function

        Public Function ToDateTime(provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Conv.ToDateTime(provider)
        End Function

        Public Overloads Function ToString(provider As IFormatProvider) As String Implements IConvertible.ToString
            Return Conv.ToString(provider)
        End Function

        Public Function ToType(conversionType As Type, provider As IFormatProvider) As Object Implements IConvertible.ToType
            Return Conv.ToType(conversionType, provider)
        End Function

        ' Format(rs!name, "000"): the value formatted, as the value itself is.
        Public Overloads Function ToString(format As String, provider As IFormatProvider) As String Implements IFormattable.ToString
            Dim formatavel = TryCast(Value, IFormattable)
            Return If(formatavel Is Nothing, Conv.ToString(provider), formatavel.ToString(format, provider))
        End Function
    End Class
End Namespace
