' The ADODB stand-in as jalneMex's own lookups use it: Busca_Campo_Tabela and Busca_Count open a
' Recordset on Variaveis.CnBanco, here the PostgreSQL database that db/setup.sh starts
' (localhost:5432, database pdv, role pdv).
Imports jalneMex

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AdodbTests
    Implements IDisposable

    Public Sub New()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Variaveis.CnBanco.ConnectionString = "Provider=SQLOLEDB.1;Password = pdv;Persist Security Info = True; User ID = pdv ;Initial Catalog = pdv; Data Source = localhost"
        Variaveis.CnBanco.Open()
        Variaveis.CnBanco.Execute("CREATE TEMP TABLE TBL_TESTE_STUBS (CD_TESTE INTEGER PRIMARY KEY, DS_NOME VARCHAR(50), X_ATIVO BOOLEAN)")
        Variaveis.CnBanco.Execute("INSERT INTO TBL_TESTE_STUBS VALUES (1, 'ANA', 1), (2, 'BIA', 0), (3, 'CAIO', 1)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Variaveis.CnBanco.Close()
    End Sub

    <Fact>
    Public Sub Busca_Campo_Tabela_returns_the_field_of_the_row_the_filter_finds()
        Assert.Equal("BIA", Funcoes.Busca_Campo_Tabela("Teste", "DS_NOME", "TBL_TESTE_STUBS WITH (NOLOCK)", "CD_TESTE = 2"))
        Assert.Equal("", Funcoes.Busca_Campo_Tabela("Teste", "DS_NOME", "TBL_TESTE_STUBS", "CD_TESTE = 9"))
    End Sub

    ''' <summary>Busca_Count reports a failure in a modal dialog (Trata_Erros): the call must return.</summary>
    Private Shared Function Returned(Of T)(work As Func(Of T)) As T
        Dim task = System.Threading.Tasks.Task.Run(work)
        Assert.True(task.Wait(60000), "the query failed and Trata_Erros opened its dialog")
        Return task.Result
    End Function

    <Fact>
    Public Sub Busca_Count_counts_the_rows_the_filter_finds()
        Assert.Equal(2L, Returned(Function() Funcoes.Busca_Count("TBL_TESTE_STUBS", "X_ATIVO = 1")))
        ' LIKE ignores case, as under SQL Server's default collation.
        Assert.Equal(1L, Returned(Function() Funcoes.Busca_Count("TBL_TESTE_STUBS", "X_ATIVO = 1 AND DS_NOME LIKE 'a%'")))
    End Sub

    <Fact>
    Public Sub A_bad_query_gives_no_value_and_leaves_the_connection_usable()
        Assert.Equal("", Funcoes.Busca_Campo_Tabela("Teste", "DS_NOME", "TBL_QUE_NAO_EXISTE", "CD_TESTE = 1"))
        Assert.Equal("CAIO", Funcoes.Busca_Campo_Tabela("Teste", "DS_NOME", "TBL_TESTE_STUBS", "CD_TESTE = 3"))
    End Sub

    ''' <summary>The login's date-format check sends SQL Server's "dbcc useroptions".</summary>
    <Fact>
    Public Sub Verifica_DateFormat_reads_the_session_date_format()
        Variaveis.Ds_Dateformat = ""
        Returned(Function()
                     Funcoes.Verifica_DateFormat()
                     Return True
                 End Function)
        Assert.Equal("dmy", Variaveis.Ds_Dateformat)
    End Sub
End Class
