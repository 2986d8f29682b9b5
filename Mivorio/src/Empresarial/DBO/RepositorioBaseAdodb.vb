Imports System.Dynamic
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Reflection

Namespace Mivorio.Empresaria.DBO.Repositorios

    ''' <summary>
    ''' Base repository over an ADODB connection: runs commands and maps the rows it reads to
    ''' values, to the caller's classes (column name or alias = property name) or, for Object,
    ''' to a row whose columns are read by name.
    ''' </summary>
    Public Class RepositorioBaseAdodb

        ''' <summary>
        ''' The other two constructors leave this as Nothing, so with the parameterless one the
        ''' ADODB paths work only when a derived class overrides Conexao.
        ''' </summary>
        Private _conexao As ADODB.Connection

        ''' <summary>Set when the repository runs on an ADO.NET connection (another database than the program's) instead of ADODB.</summary>
        Private _conexaoAdoNet As Common.DbConnection

        Public Sub New(ByVal conexao As ADODB.Connection)
            _conexao = conexao
        End Sub

        ''' <summary>A repository on an ADO.NET connection; its commands take "?" placeholders too.</summary>
        Protected Sub New(ByVal conexaoAdoNet As Common.DbConnection)
            _conexaoAdoNet = conexaoAdoNet
        End Sub

        Protected Sub New()
        End Sub

        ''' <summary>The connection the commands run on; opened on first use when closed.</summary>
        Public Overridable ReadOnly Property Conexao As ADODB.Connection
            Get
                Return _conexao
            End Get
        End Property

        ''' <summary>What the commands of one connection lock on.</summary>
        Private ReadOnly Property Trava As Object
            Get
                ' When an ADO.NET connection is set it is the lock object; otherwise the ADODB
                ' connection object is. Two repository instances sharing one Connection therefore
                ' serialize with each other too.
                Return If(CObj(_conexaoAdoNet), Conexao)
            End Get
        End Property

        Private Function ConexaoAberta() As ADODB.Connection
            Dim cn = Conexao
            ' A closed connection is opened here on demand, and an open one is reused.
            ' CriarComando and the parameterless read path both get their connection through this
            ' function.
            If cn.State = ADODB.ObjectStateEnum.adStateClosed Then cn.Open()
            Return cn
        End Function

        ''' <summary>
        ''' Runs a command and returns the number of records it affected. Commands on one connection
        ''' run one at a time, as the screens poll it from worker threads too.
        ''' </summary>
        Public Function ExecutarComando(ByVal sql As String, ByVal ParamArray parametros() As Object) As Integer
            ' Starting at 0 means that if ADODB leaves the out value empty or non-numeric, the
            ' IsNumeric check below gives 0 instead of failing.
            Dim afetados As Object = 0
            SyncLock Trava
                ' Returning from inside SyncLock still releases the lock.
                If _conexaoAdoNet IsNot Nothing Then Return ComandoAdoNet(sql, parametros).ExecuteNonQuery()
                ' Without values the text runs directly on the connection; with values,
                ' CriarComando binds them to the ? marks in order.
                If parametros Is Nothing OrElse parametros.Length = 0 Then
                    ConexaoAberta().Execute(sql, afetados)
                Else
                    CriarComando(sql, parametros).Execute(afetados)
                End If
            End SyncLock
            Return If(IsNumeric(afetados), CInt(afetados), 0)
        End Function

        Public Function Query(ByVal sql As String) As Integer
            Return ExecutarComando(sql)
        End Function

        ''' <summary>Runs an INSERT and returns the identity it generated.</summary>
        Public Function Inserir(ByVal sql As String) As Integer
            ' The insert and SELECT @@IDENTITY are held under one lock so no other thread's
            ' statement runs between them. SyncLock is re-entrant on the same thread, so the
            ' nested locks in ExecutarComando and Ler do not deadlock.
            SyncLock Trava
                ExecutarComando(sql)
                Return BuscarPorQuery(Of Integer)("SELECT @@IDENTITY")
            End SyncLock
        End Function

        ''' <summary>The first row of the query as a row object, or Nothing.</summary>
        Public Function BuscarPorQuery(ByVal sql As String) As Object
            ' Asking for Object makes Mapear build an ExpandoObject, so callers read the columns
            ' late-bound by name.
            Return BuscarPorQuery(Of Object)(sql)
        End Function

        ''' <summary>The first row of the query mapped to T, or T's default when there is none.</summary>
        Public Function BuscarPorQuery(Of T)(ByVal sql As String, ByVal ParamArray parametros() As Object) As T
            Dim lista = Ler(Of T)(sql, parametros, 1)
            ' A maximum of 1 stops reading after the first row. An empty result converts Nothing
            ' to T's default, for example 0 for Integer or False for Boolean.
            Return If(lista.Count > 0, lista(0), Nothing)
        End Function

        Public Function BuscarTodosPorQuery(Of T)(ByVal sql As String, ByVal ParamArray parametros() As Object) As List(Of T)
            ' Integer.MaxValue means the read goes on until the end of the result.
            Return Ler(Of T)(sql, parametros, Integer.MaxValue)
        End Function

        ''' <summary>The entity T whose key ([Key] column of its [Table]) equals codigo.</summary>
        Public Function BuscarPorQueryGerador(Of T)(ByVal codigo As Integer) As T
            ' For HistoricoContabil this builds "SELECT CD_HISTORICO AS Codigo, DS_HISTORICO AS
            ' Descricao, ... FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = ?".
            Return BuscarPorQuery(Of T)(String.Format("{0} WHERE {1} = ?", SqlSelecao(GetType(T)), ColunaChave(GetType(T))), codigo)
        End Function

        ''' <summary>The first entity T that the filter (an SQL condition) selects.</summary>
        Public Function BuscarPorQueryGerador(Of T)(ByVal filtro As String) As T
            ' The filter goes into the SQL text as written and no values are bound, so it must be
            ' a complete condition with its literals already written in.
            Return BuscarPorQuery(Of T)(String.Format("{0} WHERE {1}", SqlSelecao(GetType(T)), filtro))
        End Function

        Friend Shared Function SqlSelecao(ByVal tipo As Type) As String
            ' A property whose column has the same name is selected bare. Any other is aliased to
            ' the property name, as in DS_OBS AS Observacao, so that Mapear can match it.
            Dim colunas = PropriedadesMapeadas(tipo).Select(Function(p) If(NomeColuna(p) = p.Name, p.Name, NomeColuna(p) & " AS " & p.Name))
            Return String.Format("SELECT {0} FROM {1}", String.Join(", ", colunas), NomeTabela(tipo))
        End Function

        Friend Shared Function PropriedadesMapeadas(ByVal tipo As Type) As IEnumerable(Of PropertyInfo)
            ' Read-only properties and [NotMapped] ones are left out of the SELECT.
            Return tipo.GetProperties().Where(Function(p) p.CanWrite AndAlso p.GetCustomAttribute(Of NotMappedAttribute)() Is Nothing)
        End Function

        Friend Shared Function NomeTabela(ByVal tipo As Type) As String
            Dim tabela = tipo.GetCustomAttribute(Of TableAttribute)()
            ' Without [Table] the class name is used as the table name, and a [Table] without a
            ' schema gives its name alone. NotaCompra, for example, gives
            ' DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.
            Return If(tabela Is Nothing, tipo.Name, If(tabela.Schema Is Nothing, "", tabela.Schema & ".") & tabela.Name)
        End Function

        Friend Shared Function NomeColuna(ByVal prop As PropertyInfo) As String
            Dim coluna = prop.GetCustomAttribute(Of ColumnAttribute)()
            Return If(coluna Is Nothing OrElse coluna.Name Is Nothing, prop.Name, coluna.Name)
        End Function

        Friend Shared Function ColunaChave(ByVal tipo As Type) As String
            ' First throws InvalidOperationException when no mapped property has [Key].
            Return NomeColuna(PropriedadesMapeadas(tipo).First(Function(p) p.GetCustomAttribute(Of KeyAttribute)() IsNot Nothing))
        End Function

        Public Sub Dispose()
        End Sub

        Private Function CriarComando(ByVal sql As String, ByVal parametros() As Object) As ADODB.Command
            Dim comando As New ADODB.Command
            comando.ActiveConnection = ConexaoAberta()
            comando.CommandType = ADODB.CommandTypeEnum.adCmdText
            comando.CommandText = sql
            For i As Integer = 0 To parametros.Length - 1
                ' Values become input parameters p0, p1 and so on, typed by TipoParametro, and
                ' Nothing is sent as DBNull so the ? binds to NULL.
                comando.Parameters.Append(comando.CreateParameter("p" & i, TipoParametro(parametros(i)), ADODB.ParameterDirectionEnum.adParamInput, -1, If(parametros(i), DBNull.Value)))
            Next
            Return comando
        End Function

        Private Shared Function TipoParametro(ByVal valor As Object) As ADODB.DataTypeEnum
            ' The checks run in order, and anything they do not match is sent as adVarChar,
            ' including String, Nothing and Guid. For example, 12L gives adBigInt and 3.5D gives
            ' adNumeric.
            If TypeOf valor Is Integer OrElse TypeOf valor Is Short OrElse TypeOf valor Is Byte Then Return ADODB.DataTypeEnum.adInteger
            If TypeOf valor Is Long Then Return ADODB.DataTypeEnum.adBigInt
            If TypeOf valor Is Decimal OrElse TypeOf valor Is Double OrElse TypeOf valor Is Single Then Return ADODB.DataTypeEnum.adNumeric
            If TypeOf valor Is Boolean Then Return ADODB.DataTypeEnum.adBoolean
            If TypeOf valor Is Date Then Return ADODB.DataTypeEnum.adDBTimeStamp
            Return ADODB.DataTypeEnum.adVarChar
        End Function

        Private Function Ler(Of T)(ByVal sql As String, ByVal parametros() As Object, ByVal maximo As Integer) As List(Of T)
            SyncLock Trava
                ' The lock is held for the whole read, so no other thread's statement reaches the
                ' connection while this recordset or reader is still open.
                Return LerRegistros(Of T)(sql, parametros, maximo)
            End SyncLock
        End Function

        Private Function ComandoAdoNet(ByVal sql As String, ByVal parametros() As Object) As Common.DbCommand
            If _conexaoAdoNet.State <> ConnectionState.Open Then _conexaoAdoNet.Open()
            Dim comando = _conexaoAdoNet.CreateCommand()
            ' Each ? becomes a named @pN. For example, "A = ? AND B = ?" splits into three parts
            ' and becomes "A = @p1 AND B = @p2", bound to parametros(0) and parametros(1). There
            ' must be at least as many values as ? marks, counting every ? in the text.
            Dim partes = sql.Split("?"c)
            Dim texto As New Text.StringBuilder(partes(0))
            For i As Integer = 1 To partes.Length - 1
                Dim parametro = comando.CreateParameter()
                parametro.ParameterName = "@p" & i
                parametro.Value = If(parametros(i - 1), DBNull.Value)
                comando.Parameters.Add(parametro)
                texto.Append("@p" & i).Append(partes(i))
            Next
            ' With no values the original text is sent unchanged; otherwise the rewritten text is
            ' sent.
            comando.CommandText = If(parametros Is Nothing OrElse parametros.Length = 0, sql, texto.ToString())
            Return comando
        End Function

        Private Function LerRegistros(Of T)(ByVal sql As String, ByVal parametros() As Object, ByVal maximo As Integer) As List(Of T)
            Dim resultado As New List(Of T)
            If _conexaoAdoNet IsNot Nothing Then
                Using leitor = ComandoAdoNet(sql, parametros).ExecuteReader()
                    Dim nomes = Enumerable.Range(0, leitor.FieldCount).Select(Function(i) leitor.GetName(i)).ToArray()
                    ' The count is checked before Read, so with a maximum of 1 the reader never
                    ' advances past the first row.
                    Do While resultado.Count < maximo AndAlso leitor.Read()
                        Dim valores(leitor.FieldCount - 1) As Object
                        leitor.GetValues(valores)
                        resultado.Add(CType(Mapear(nomes, valores, GetType(T)), T))
                    Loop
                End Using
                Return resultado
            End If
            Dim rs As ADODB.Recordset
            ' Without values a client-side, static, read-only recordset is opened; with values,
            ' the command's Execute supplies the recordset.
            If parametros Is Nothing OrElse parametros.Length = 0 Then
                rs = New ADODB.Recordset
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(sql, ConexaoAberta(), ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Else
                rs = CriarComando(sql, parametros).Execute()
            End If
            Try
                ' A statement that returns no rows set leaves the recordset closed, and the result
                ' is then an empty list.
                If rs.State = ADODB.ObjectStateEnum.adStateClosed Then Return resultado
                Dim nomes = Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Name).ToArray()
                Do While Not rs.EOF AndAlso resultado.Count < maximo
                    resultado.Add(CType(Mapear(nomes, Enumerable.Range(0, nomes.Length).Select(Function(i) rs.Fields(i).Value).ToArray(), GetType(T)), T))
                    rs.MoveNext()
                Loop
            Finally
                ' Runs even when mapping throws, so the recordset is not left open.
                If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            End Try
            Return resultado
        End Function

        Private Shared Function Mapear(ByVal nomes() As String, ByVal valores() As Object, ByVal tipo As Type) As Object
            If tipo Is GetType(Object) Then
                Dim linha As IDictionary(Of String, Object) = New ExpandoObject()
                For i As Integer = 0 To nomes.Length - 1
                    ' DBNull becomes Nothing, so members of the dynamic row can be compared with
                    ' Nothing.
                    linha(nomes(i)) = If(IsDBNull(valores(i)), Nothing, valores(i))
                Next
                Return linha
            End If
            If EhValorSimples(tipo) Then
                ' For a simple T only the first column is used, so SELECT COUNT(*) comes back as
                ' that count.
                Return Converter(valores(0), tipo)
            End If
            Dim objeto = Activator.CreateInstance(tipo)
            For i As Integer = 0 To nomes.Length - 1
                ' Columns match properties by name, ignoring case, and otherwise match public
                ' fields. A column that has neither is skipped without error.
                Dim prop = tipo.GetProperty(nomes(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop IsNot Nothing AndAlso prop.CanWrite Then
                    prop.SetValue(objeto, Converter(valores(i), prop.PropertyType), Nothing)
                Else
                    Dim campo = tipo.GetField(nomes(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                    If campo IsNot Nothing Then campo.SetValue(objeto, Converter(valores(i), campo.FieldType))
                End If
            Next
            Return objeto
        End Function

        Private Shared Function EhValorSimples(ByVal tipo As Type) As Boolean
            ' Nullable(Of Integer) counts as simple because its underlying type, Integer, is
            ' primitive.
            Dim baseTipo = If(Nullable.GetUnderlyingType(tipo), tipo)
            Return baseTipo.IsPrimitive OrElse baseTipo.IsEnum OrElse baseTipo Is GetType(String) OrElse baseTipo Is GetType(Decimal) OrElse baseTipo Is GetType(Date) OrElse baseTipo Is GetType(Guid)
        End Function

        ''' <summary>Converts a column value to the target type; NULL gives the type's default.</summary>
        Friend Shared Function Converter(ByVal valor As Object, ByVal tipo As Type) As Object
            Dim baseTipo = Nullable.GetUnderlyingType(tipo)
            If valor Is Nothing OrElse IsDBNull(valor) Then
                ' NULL becomes a non-nullable value type's default, such as 0 or False, and
                ' becomes Nothing for Nullable and reference types.
                Return If(tipo.IsValueType AndAlso baseTipo Is Nothing, Activator.CreateInstance(tipo), Nothing)
            End If
            If baseTipo Is Nothing Then baseTipo = tipo
            If baseTipo.IsInstanceOfType(valor) Then Return valor
            ' Enums go through Int64, so a numeric column of any integer size converts.
            If baseTipo.IsEnum Then Return [Enum].ToObject(baseTipo, Convert.ToInt64(valor))
            If baseTipo Is GetType(Boolean) AndAlso TypeOf valor Is String Then
                ' Only "1" or "true" (any case) count as True; any other text, such as "S", gives
                ' False.
                Return valor.ToString() = "1" OrElse String.Equals(valor.ToString(), "true", StringComparison.OrdinalIgnoreCase)
            End If
            If baseTipo Is GetType(Guid) Then Return New Guid(valor.ToString())
            ' Text properties take numbers and dates as the program shows them (the current culture).
            If baseTipo Is GetType(String) Then Return Convert.ToString(valor)
            ' Anything else goes through ChangeType with the invariant culture. A Decimal 2.5 read
            ' into an Integer property, for example, rounds to 2.
            Return Convert.ChangeType(valor, baseTipo, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
