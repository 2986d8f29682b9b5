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

        Private _conexao As ADODB.Connection

        Public Sub New(ByVal conexao As ADODB.Connection)
            _conexao = conexao
        End Sub

        Protected Sub New()
        End Sub

        ''' <summary>The connection the commands run on; opened on first use when closed.</summary>
        Public Overridable ReadOnly Property Conexao As ADODB.Connection
            Get
                Return _conexao
            End Get
        End Property

        Private Function ConexaoAberta() As ADODB.Connection
            Dim cn = Conexao
            If cn.State = 0 Then cn.Open()
            Return cn
        End Function

        ''' <summary>
        ''' Runs a command and returns the number of records it affected. Commands on one connection
        ''' run one at a time, as the screens poll it from worker threads too.
        ''' </summary>
        Public Function ExecutarComando(ByVal sql As String, ByVal ParamArray parametros() As Object) As Integer
            Dim afetados As Object = 0
            SyncLock Conexao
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
            SyncLock Conexao
                ExecutarComando(sql)
                Return BuscarPorQuery(Of Integer)("SELECT @@IDENTITY")
            End SyncLock
        End Function

        ''' <summary>The first row of the query as a row object, or Nothing.</summary>
        Public Function BuscarPorQuery(ByVal sql As String) As Object
            Return BuscarPorQuery(Of Object)(sql)
        End Function

        ''' <summary>The first row of the query mapped to T, or T's default when there is none.</summary>
        Public Function BuscarPorQuery(Of T)(ByVal sql As String, ByVal ParamArray parametros() As Object) As T
            Dim lista = Ler(Of T)(sql, parametros, 1)
            Return If(lista.Count > 0, lista(0), Nothing)
        End Function

        Public Function BuscarTodosPorQuery(Of T)(ByVal sql As String, ByVal ParamArray parametros() As Object) As List(Of T)
            Return Ler(Of T)(sql, parametros, Integer.MaxValue)
        End Function

        ''' <summary>The entity T whose key ([Key] column of its [Table]) equals codigo.</summary>
        Public Function BuscarPorQueryGerador(Of T)(ByVal codigo As Integer) As T
            Return BuscarPorQuery(Of T)(String.Format("{0} WHERE {1} = ?", SqlSelecao(GetType(T)), ColunaChave(GetType(T))), codigo)
        End Function

        ''' <summary>The first entity T that the filter (an SQL condition) selects.</summary>
        Public Function BuscarPorQueryGerador(Of T)(ByVal filtro As String) As T
            Return BuscarPorQuery(Of T)(String.Format("{0} WHERE {1}", SqlSelecao(GetType(T)), filtro))
        End Function

        Friend Shared Function SqlSelecao(ByVal tipo As Type) As String
            Dim colunas = PropriedadesMapeadas(tipo).Select(Function(p) If(NomeColuna(p) = p.Name, p.Name, NomeColuna(p) & " AS " & p.Name))
            Return String.Format("SELECT {0} FROM {1}", String.Join(", ", colunas), NomeTabela(tipo))
        End Function

        Friend Shared Function PropriedadesMapeadas(ByVal tipo As Type) As IEnumerable(Of PropertyInfo)
            Return tipo.GetProperties().Where(Function(p) p.CanWrite AndAlso p.GetCustomAttribute(Of NotMappedAttribute)() Is Nothing)
        End Function

        Friend Shared Function NomeTabela(ByVal tipo As Type) As String
            Dim tabela = tipo.GetCustomAttribute(Of TableAttribute)()
            Return If(tabela Is Nothing, tipo.Name, If(tabela.Schema Is Nothing, "", tabela.Schema & ".") & tabela.Name)
        End Function

        Friend Shared Function NomeColuna(ByVal prop As PropertyInfo) As String
            Dim coluna = prop.GetCustomAttribute(Of ColumnAttribute)()
            Return If(coluna Is Nothing OrElse coluna.Name Is Nothing, prop.Name, coluna.Name)
        End Function

        Friend Shared Function ColunaChave(ByVal tipo As Type) As String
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
                comando.Parameters.Append(comando.CreateParameter("p" & i, TipoParametro(parametros(i)), ADODB.ParameterDirectionEnum.adParamInput, -1, If(parametros(i), DBNull.Value)))
            Next
            Return comando
        End Function

        Private Shared Function TipoParametro(ByVal valor As Object) As ADODB.DataTypeEnum
            If TypeOf valor Is Integer OrElse TypeOf valor Is Short OrElse TypeOf valor Is Byte Then Return ADODB.DataTypeEnum.adInteger
            If TypeOf valor Is Long Then Return ADODB.DataTypeEnum.adBigInt
            If TypeOf valor Is Decimal OrElse TypeOf valor Is Double OrElse TypeOf valor Is Single Then Return ADODB.DataTypeEnum.adNumeric
            If TypeOf valor Is Boolean Then Return ADODB.DataTypeEnum.adBoolean
            If TypeOf valor Is Date Then Return ADODB.DataTypeEnum.adDBTimeStamp
            Return ADODB.DataTypeEnum.adVarChar
        End Function

        Private Function Ler(Of T)(ByVal sql As String, ByVal parametros() As Object, ByVal maximo As Integer) As List(Of T)
            SyncLock Conexao
                Return LerRegistros(Of T)(sql, parametros, maximo)
            End SyncLock
        End Function

        Private Function LerRegistros(Of T)(ByVal sql As String, ByVal parametros() As Object, ByVal maximo As Integer) As List(Of T)
            Dim resultado As New List(Of T)
            Dim rs As ADODB.Recordset
            If parametros Is Nothing OrElse parametros.Length = 0 Then
                rs = New ADODB.Recordset
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(sql, ConexaoAberta(), ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
            Else
                rs = CriarComando(sql, parametros).Execute()
            End If
            Try
                If rs.State = 0 Then Return resultado
                Do While Not rs.EOF AndAlso resultado.Count < maximo
                    resultado.Add(CType(Mapear(rs, GetType(T)), T))
                    rs.MoveNext()
                Loop
            Finally
                If rs.State <> 0 Then rs.Close()
            End Try
            Return resultado
        End Function

        Private Shared Function Mapear(ByVal rs As ADODB.Recordset, ByVal tipo As Type) As Object
            If tipo Is GetType(Object) Then
                Dim linha As IDictionary(Of String, Object) = New ExpandoObject()
                For i As Integer = 0 To rs.Fields.Count - 1
                    Dim valor = rs.Fields(i).Value
                    linha(rs.Fields(i).Name) = If(IsDBNull(valor), Nothing, valor)
                Next
                Return linha
            End If
            If EhValorSimples(tipo) Then
                Return Converter(rs.Fields(0).Value, tipo)
            End If
            Dim objeto = Activator.CreateInstance(tipo)
            For i As Integer = 0 To rs.Fields.Count - 1
                Dim prop = tipo.GetProperty(rs.Fields(i).Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop IsNot Nothing AndAlso prop.CanWrite Then
                    prop.SetValue(objeto, Converter(rs.Fields(i).Value, prop.PropertyType), Nothing)
                Else
                    Dim campo = tipo.GetField(rs.Fields(i).Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                    If campo IsNot Nothing Then campo.SetValue(objeto, Converter(rs.Fields(i).Value, campo.FieldType))
                End If
            Next
            Return objeto
        End Function

        Private Shared Function EhValorSimples(ByVal tipo As Type) As Boolean
            Dim baseTipo = If(Nullable.GetUnderlyingType(tipo), tipo)
            Return baseTipo.IsPrimitive OrElse baseTipo.IsEnum OrElse baseTipo Is GetType(String) OrElse baseTipo Is GetType(Decimal) OrElse baseTipo Is GetType(Date) OrElse baseTipo Is GetType(Guid)
        End Function

        ''' <summary>Converts a column value to the target type; NULL gives the type's default.</summary>
        Friend Shared Function Converter(ByVal valor As Object, ByVal tipo As Type) As Object
            Dim baseTipo = Nullable.GetUnderlyingType(tipo)
            If valor Is Nothing OrElse IsDBNull(valor) Then
                Return If(tipo.IsValueType AndAlso baseTipo Is Nothing, Activator.CreateInstance(tipo), Nothing)
            End If
            If baseTipo Is Nothing Then baseTipo = tipo
            If baseTipo.IsInstanceOfType(valor) Then Return valor
            If baseTipo.IsEnum Then Return [Enum].ToObject(baseTipo, Convert.ToInt64(valor))
            If baseTipo Is GetType(Boolean) AndAlso TypeOf valor Is String Then
                Return valor.ToString() = "1" OrElse String.Equals(valor.ToString(), "true", StringComparison.OrdinalIgnoreCase)
            End If
            If baseTipo Is GetType(Guid) Then Return New Guid(valor.ToString())
            Return Convert.ChangeType(valor, baseTipo, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
