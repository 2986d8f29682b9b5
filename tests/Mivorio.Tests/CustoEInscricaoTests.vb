' Two checks run here. Deleting a sale's average cost through CustoMedioVenda must leave rows of
' other origins under the same launch. The string extension EhInscricaoEstadualValida must accept
' or reject registrations by each state's rule. The first check inserts its own launch-9101 rows
' and deletes them in Finally, whatever the asserts did.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Servico
Imports Mivorio.Empresarial.Utilitarios.Extensions

Public Class CustoEInscricaoTests

    ' The PDV deletes a cancelled sale's average-cost rows (origin 44) and leaves those of other origins.
    <Fact>
    Public Sub ExcluirCustoMedio_RemoveSoOsCustosDaVenda()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        Const sql As String = "INSERT INTO DBO.TBL_MATERIAIS_KARDEX_CUSTO (CD_EMPRESA, CD_FILIAL, CD_ITEM, CD_LANCAMENTO, CD_MATERIAL, CD_ORIGEM, VL_CUSTO_MEDIO) VALUES (1, 1, 1, ?, 1, ?, 2.5)"
        ' Same launch 9101 with two origins, 44 and 1, so only the origin can decide which row
        ' survives.
        repositorio.ExecutarComando(sql, 9101, 44)
        repositorio.ExecutarComando(sql, 9101, 1)
        Try
            CustoMedioVenda.ExcluirCustoMedio(9101, "frm_Principal")

            Assert.Equal(0, repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_LANCAMENTO = ? AND CD_ORIGEM = ?", 9101, 44))
            Assert.Equal(1, repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_LANCAMENTO = ? AND CD_ORIGEM = ?", 9101, 1))
        Finally
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO WHERE CD_LANCAMENTO = ?", 9101)
        End Try
    End Sub

    ' CheckIE (prjPDV, jalneMex) takes the state registration with its punctuation stripped; each state has its own check digits.
    <Theory>
    <InlineData("110042490114", "SP", True)>
    <InlineData("110042490115", "SP", False)>
    <InlineData("0623079040081", "MG", True)>
    <InlineData("100000306", "BA", True)>
    <InlineData("251040852", "PR", False)>
    Public Sub EhInscricaoEstadualValida_SegueODigitoDoEstado(ByVal inscricao As String, ByVal uf As String, ByVal valida As Boolean)
        ' The two SP cases differ only in their last digit, so that digit alone flips the result
        ' between them.
        Assert.Equal(valida, inscricao.EhInscricaoEstadualValida(uf))
    End Sub

End Class
