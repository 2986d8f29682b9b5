' The OLE DB and SqlClient stand-ins (stubs/AdoNet) as jalneMex's own routines use them, against the
' database of db/setup.sh: OleDbDataAdapter filled from a SELECT and a connection string, from an
' ADODB Recordset, and a SqlConnection opened on the program's server settings.
Imports jalneMex

Public Class AdoNetTests
    Implements IDisposable

    Public Sub New()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Variaveis.CnBanco.Open("Provider=SQLOLEDB.1;Password=pdv;Persist Security Info=True;User ID=pdv;Initial Catalog=pdv;Data Source=localhost")
        Variaveis.Ds_Server_Name = "localhost" : Variaveis.User_DB = "pdv" : Variaveis.Senha_DB = "pdv"
        Variaveis.st_Status = New Windows.Forms.ToolStripStatusLabel
        Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = 990001")
        Variaveis.CnBanco.Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, NR_CUPOM_FISCAL, VL_DESCONTO) VALUES (990001, 1, 4321, 1.5)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Variaveis.CnBanco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = 990001")
        Variaveis.CnBanco.Close()
    End Sub

    ''' <summary>A failure is reported in a modal dialog (Trata_Erros): the call must return.</summary>
    Private Shared Function Returned(Of T)(work As Func(Of T)) As T
        Dim task = System.Threading.Tasks.Task.Run(work)
        Assert.True(task.Wait(60000), "the query failed and Trata_Erros opened its dialog")
        Return task.Result
    End Function

    <Fact>
    Public Sub Get_Configuracoes_Padrao_Sistema_fills_the_settings_from_its_select()
        Dim Ds = Returned(Function() Funcoes.Get_Configuracoes_Padrao_Sistema())
        Dim Tabela = Ds.Tables("SEL_CONFIGURACOES_PADRAO_SISTEMA")
        Assert.Equal(1, Tabela.Rows.Count)
        Assert.True(Tabela.Columns.Contains("NR_METODO_PERIODO_CONTABIL"))
    End Sub

    ''' <summary>Get_PDV opens a SqlConnection on the server settings and reads SEL_PDV through
    ''' Set_Data_Pesquisa, which fills the DataSet from an ADODB Recordset.</summary>
    <Fact>
    Public Sub Get_PDV_reads_the_receipt_the_filter_finds()
        Dim Ds = Returned(Function() Funcoes.Get_PDV("CD_PDV = 990001"))
        Dim Linhas = Ds.Tables("SEL_PDV").Rows
        Assert.Equal(1, Linhas.Count)
        Assert.Equal(4321L, CLng(Linhas(0)("NR_CUPOM_FISCAL")))
        Assert.Equal(1.5D, CDec(Linhas(0)("VL_DESCONTO")))
    End Sub
End Class
