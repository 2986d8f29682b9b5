Imports Xunit

''' <summary>
''' The receivables window (frm_Financeiro_Baixa_Titulos) as the seed's ADMIN opens it from the main
''' window, behind the licence check (Programa): the seed's open titles of customer 2 listed with the
''' window's search key, and the titles the search hands to the settling
''' (TMP_FINANCEIRO_TITULOS_ABAIXAR) read back from the database.
''' </summary>
Public Class RecebimentosTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Shared Sub Listar(Logon As Form)
        Programa.Principal().Show()
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        ClientesTests.Abrir(Titulos)
        Application.DoEvents()
        ClientesTests.Tecla(Titulos, "Cd_Pesquisar")
        For Each Linha As DataGridViewRow In CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView).Rows
            Programa.Anotar(String.Format("Título: {0}/{1} {2} {3:0.00}", Linha.Cells("CD_LANCAMENTO").Value, Linha.Cells("NR_PARCELA").Value, Linha.Cells("DS_CLIENTE").Value, Linha.Cells("VL_SALDO").Value))
        Next
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        Linhas.Open("SELECT CD_LANCAMENTO, NR_PARCELA, CD_ENTIDADE, VL_SALDO FROM DBO.TMP_FINANCEIRO_TITULOS_ABAIXAR WHERE CD_USUARIO = 1 AND X_CONTAS_CP = false ORDER BY CD_LANCAMENTO", ClientesTests.Banco())
        Do Until Linhas.EOF
            Programa.Anotar(String.Format("A baixar: {0}/{1} cliente {2} {3:0.00}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
    End Sub

    ' The window's search (with ADMIN's right to search receivables) lists the three open titles
    ' with their balances and hands the same three to the settling.
    <Fact>
    Public Sub Recebimentos_ListaOsTitulosEmAberto()
        Dim Textos = Programa.Executar(AddressOf Listar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Usuário sem Permissão"))
        Assert.Equal({"Título: 1/1 CONSUMIDOR FINAL 100,00", "Título: 2/1 CONSUMIDOR FINAL 50,00", "Título: 3/1 CONSUMIDOR FINAL 30,00"}, Textos.Where(Function(t) t.StartsWith("Título: ")))
        Assert.Equal({"A baixar: 1/1 cliente 2 100,00", "A baixar: 2/1 cliente 2 50,00", "A baixar: 3/1 cliente 2 30,00"}, Textos.Where(Function(t) t.StartsWith("A baixar: ")))
    End Sub

End Class
