' Seeds two plan accounts and three accounting entries, then has Prosoft build the fixed-layout
' text for the sales option over one month. Only one entry falls inside both the option and the
' period. The text comes out as one CTA line per account, then the LC1 line for that entry. Each
' seeded row is removed in the Finally block.
Imports Mivorio.Empresarial.DBO
Imports TalneTix.Entities.Exportacoes.Prosoft.Enums
Imports TalneTix.Negocios.Exportacoes.Prosoft

' jalneMex's frm_Exportar_Contabilidade_Layout_Fixo writes the accounting entries of the checked
' options in the fixed layout: the accounts first (CTA, under their linked code), then the entries (LC1).
Public Class ProsoftTests

    <Fact>
    Public Sub GerarLayout_ExportaSoOsLancamentosDaOpcaoMarcadaComAsContasVinculadas()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        Const conta As String = "INSERT INTO DBO.TBL_CONTABIL_PLANO_CONTAS (CD_CONTA, CD_EMPRESA, CD_CONTA_VINCULADA, DS_CLASSIFICACAO, DS_CONTA) VALUES (?, 1, ?, ?, ?)"
        Const lancamento As String = "INSERT INTO DBO.TBL_CONTABIL_LANCAMENTOS_CTB (CD_EMPRESA, CD_FILIAL, CD_ORIGEM, DT_LANCAMENTO, NR_DOCUMENTO, CD_CONTA_DEBITO, CD_CONTA_CREDITO, VL_LANCAMENTO, DS_COMPLEMENTO) VALUES (1, 1, ?, ?, 55, 9301, 9302, ?, 'TARIFA')"
        ' Account 9301 has linked code 77, so its CTA line and the entry's debit show 00077.
        ' Account 9302 has no link and keeps its own code, 09302.
        repositorio.ExecutarComando(conta, 9301, 77, "1.1.01", "CAIXA")
        repositorio.ExecutarComando(conta, 9302, Nothing, "2.1.05-3", "BANCO")
        ' This entry is the only one selected: origin 2 falls inside the period. Its 15:00 time
        ' does not push it out of the last day's range. The origin-9 entry and the next month's
        ' entry are left out, which gives NumeroRegistros 1.
        repositorio.ExecutarComando(lancamento, 2, New Date(2026, 3, 10, 15, 0, 0), 1234.5D)
        repositorio.ExecutarComando(lancamento, 9, New Date(2026, 3, 11), 10D)
        repositorio.ExecutarComando(lancamento, 2, New Date(2026, 4, 1), 10D)
        Try
            Dim prosoft As New Prosoft(OrigemLancamentoContabil.Vendas, "1", "1", "01/03/2026", "31/03/2026")
            Dim linhas = prosoft.GerarLayout().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

            Assert.Equal(1, prosoft.NumeroRegistros)
            Assert.Equal(3, linhas.Length)
            ' The classification loses its punctuation: "1.1.01" becomes 1101 and "2.1.05-3"
            ' becomes 21053. Each is padded to 15 characters.
            Assert.StartsWith("CTA00001   00077" & "1101".PadRight(15) & "CAIXA".PadRight(30) & "10", linhas(0))
            Assert.StartsWith("CTA00002   09302" & "21053".PadRight(15) & "BANCO", linhas(1))
            ' The date is written as ddMMyyyy and the origin as 002. The value 1234.5 becomes
            ' 0000000001234,50: sixteen characters with a comma and two decimals.
            Assert.StartsWith("LC100001   1" & "10032026" & "55".PadRight(10) & Space(35) & "002" & "00077" & Space(19) & "09302" & Space(19) & "0000000001234,50" & "TARIFA ", linhas(2))
            Assert.Equal(448, linhas(2).Length)
        Finally
            ' All three entries share debit account 9301, so this one delete removes each of them.
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_CONTA_DEBITO = 9301")
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (9301, 9302)")
        End Try
    End Sub

End Class
