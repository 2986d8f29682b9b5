Imports System.Data.Common
Imports System.Globalization
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.DBO.Enumeradoes

Namespace Mivorio.Empresarial.DBO.Enumeradoes

    ''' <summary>
    ''' The engine of a database the program talks to. The tax bookkeeping database is Firebird
    ''' (its "concomitant" installation) or PostgreSQL; the names that stand twice are the same engine.
    ''' </summary>
    Public Enum TipoBanco
        SqlServer = 0
        Firebird = 1
        Concomitante = 1
        PostgreSQL = 2
        Postgres = 2
        Postgre = 2
    End Enum

End Namespace

Namespace Mivorio.Empresarial.IntegracaoTributario

    ''' <summary>
    ''' A connection to the tax bookkeeping database (TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO):
    ''' a Firebird database file (.fdb/.gdb, or port 3050) or else a PostgreSQL database. Builds its
    ''' connection string, commands, adapters and parameters typed after the columns of the table
    ''' they write.
    ''' </summary>
    Public Class GerenciadorFirebirdPostgreSql

        Public Property Codigo As Integer
        Public Property Descricao As String
        Public Property DescricaoServidor As String
        Public Property NomeBanco As String
        Public Property NumeroPorta As Integer
        Public Property Usuario As String
        Public Property Senha As String

        Private _conexao As DbConnection

        ''' <summary>Firebird for a database file or the Firebird port, PostgreSQL otherwise.</summary>
        Public Function ObterTipoBanco() As TipoBanco
            Dim extensao = IO.Path.GetExtension(If(NomeBanco, "")).ToUpperInvariant()
            If extensao = ".FDB" OrElse extensao = ".GDB" OrElse NumeroPorta = 3050 Then Return TipoBanco.Firebird
            Return TipoBanco.PostgreSQL
        End Function

        ''' <summary>The connection string (the same keys serve the Firebird and the PostgreSQL clients).</summary>
        Public Function RetornarStringConexao() As String
            Dim construtor As New DbConnectionStringBuilder()
            construtor("Server") = DescricaoServidor
            If NumeroPorta > 0 Then construtor("Port") = NumeroPorta
            construtor("Database") = NomeBanco
            construtor("User ID") = Usuario
            construtor("Password") = Senha
            Return construtor.ConnectionString
        End Function

        ''' <summary>A new, closed connection of the engine to the database.</summary>
        Public Shared Function CriarConexao(ByVal stringConexao As String, ByVal tipoBanco As TipoBanco) As DbConnection
            If tipoBanco = TipoBanco.Firebird Then Return New FbConnection(stringConexao)
            Return New Npgsql.NpgsqlConnection(stringConexao)
        End Function

        Private Function ConexaoAberta() As DbConnection
            If _conexao Is Nothing Then _conexao = CriarConexao(RetornarStringConexao(), ObterTipoBanco())
            If _conexao.State <> ConnectionState.Open Then _conexao.Open()
            Return _conexao
        End Function

        Public Function CriarComando(ByVal sql As String) As DbCommand
            Dim comando = ConexaoAberta().CreateCommand()
            comando.CommandText = sql
            Return comando
        End Function

        ''' <summary>An adapter that fills a table with the query's rows (and, with FillSchema, its columns).</summary>
        Public Function ObterAdapter(ByVal sql As String) As DbDataAdapter
            Dim comando = CriarComando(sql)
            If TypeOf comando Is FbCommand Then Return New FbDataAdapter(CType(comando, FbCommand))
            Return New Npgsql.NpgsqlDataAdapter(CType(comando, Npgsql.NpgsqlCommand))
        End Function

        Public Function ExecutarComando(ByVal comando As DbCommand) As Integer
            Return comando.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Adds the parameter, its value converted to the type of the table's column of the same
        ''' name (without the "@"); Nothing is NULL.
        ''' </summary>
        Public Sub AdicionarParametro(ByVal comando As DbCommand, ByVal nome As String, ByVal valor As Object, ByVal tabela As DataTable)
            Dim parametro = comando.CreateParameter()
            parametro.ParameterName = nome
            Dim coluna = If(tabela Is Nothing, Nothing, tabela.Columns(nome.TrimStart("@"c)))
            If coluna IsNot Nothing Then valor = ConverterValorParaTipagemPostgreSql(coluna.DataType, valor)
            parametro.Value = If(valor Is Nothing OrElse (TypeOf valor Is String AndAlso coluna IsNot Nothing AndAlso coluna.DataType IsNot GetType(String) AndAlso CStr(valor) = ""), DBNull.Value, valor)
            comando.Parameters.Add(parametro)
        End Sub

        ''' <summary>
        ''' The value as the column type wants it (PostgreSQL does not convert text to numbers or
        ''' dates by itself); dates given as text are read as day-month-year.
        ''' </summary>
        Public Function ConverterValorParaTipagemPostgreSql(ByVal tipo As Type, ByVal valor As Object) As Object
            If valor Is Nothing OrElse IsDBNull(valor) OrElse tipo Is Nothing OrElse tipo.IsInstanceOfType(valor) Then Return valor
            If TypeOf valor Is String AndAlso CStr(valor).Trim() = "" AndAlso tipo IsNot GetType(String) Then Return Nothing
            If tipo Is GetType(Date) AndAlso TypeOf valor Is String Then
                Return Date.Parse(CStr(valor), New CultureInfo("pt-BR"))
            End If
            If tipo Is GetType(Boolean) Then Return CBool(valor)
            If tipo Is GetType(String) Then Return Convert.ToString(valor, CultureInfo.InvariantCulture)
            Return Convert.ChangeType(If(TypeOf valor Is String, CObj(Decimal.Parse(CStr(valor), NumberStyles.Any, CultureInfo.InvariantCulture)), valor), tipo, CultureInfo.InvariantCulture)
        End Function

        Public Sub FecharConexao()
            If _conexao IsNot Nothing AndAlso _conexao.State <> ConnectionState.Closed Then _conexao.Close()
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio

    Partial Public Class RepositorioBase

        ''' <summary>The engine of the database the repository runs on.</summary>
        Public _tipoBanco As DBO.Enumeradoes.TipoBanco = DBO.Enumeradoes.TipoBanco.SqlServer

        ''' <summary>A repository on another database (the tax bookkeeping one) given by its connection string and engine.</summary>
        Public Sub New(ByVal stringConexao As String, ByVal tipoBanco As DBO.Enumeradoes.TipoBanco)
            MyBase.New(IntegracaoTributario.GerenciadorFirebirdPostgreSql.CriarConexao(stringConexao, tipoBanco))
            _tipoBanco = tipoBanco
        End Sub

    End Class

End Namespace
