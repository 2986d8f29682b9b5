' Checks how CalculoDataVencimento moves a due date that lands on a weekend. It seeds three
' payment methods whose weekend rule is 0, 1 and 2. From a Friday base, it asks each method for
' the date a given number of days ahead. The seeded rows are deleted before and after the test.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Servico

' Due dates of the installments the PDV generates when it receives titles, with the payment
' method's rule for dates that fall on a weekend (1 back to Friday, 2 on to Monday).
Public Class VencimentoTests

    <Fact>
    Public Sub ObterProximaDataVencimento_FimDeSemana_SegueOMetodoDaFormaDePagamento()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        ' The Friday base makes 1 day land on Saturday and 2 days on Sunday.
        Dim sexta = New Date(2026, 12, 11)
        repositorio.ExecutarComando("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO IN (?, ?, ?)", 9900, 9901, 9902)
        Try
            For metodo = 0 To 2
                repositorio.ExecutarComando("INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO (CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, NR_METODO_TITULOS_VENCIDO_FIM_SEMANA) VALUES (?, ?, ?)",
                                            9900 + metodo, "TESTE " & metodo, metodo)
            Next
            Dim vencimento = Function(formaPagamento As Integer, dias As Integer) New CalculoDataVencimento(
                New CalculoDataVencimentoOpcoes With {.CodigoFormaPagamento = formaPagamento, .DataBaseVencimento = sexta}).ObterProximaDataVencimento(dias)

            ' Rule 0 leaves Saturday unchanged.
            Assert.Equal(New Date(2026, 12, 12), vencimento(9900, 1))
            ' Rule 1 moves both Saturday and Sunday back to the base Friday.
            Assert.Equal(sexta, vencimento(9901, 1))
            Assert.Equal(sexta, vencimento(9901, 2))
            ' Rule 2 moves Saturday and Sunday forward to Monday.
            Assert.Equal(New Date(2026, 12, 14), vencimento(9902, 1))
            Assert.Equal(New Date(2026, 12, 14), vencimento(9902, 2))
            ' Four days ahead is already Tuesday, a weekday, so rule 2 keeps it.
            Assert.Equal(New Date(2026, 12, 15), vencimento(9902, 4))
        Finally
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO IN (?, ?, ?)", 9900, 9901, 9902)
        End Try
    End Sub

End Class
