' Checks FinanceiroServico.SalvarPdfBoletoBancoDados against two receivables: 9201 on branch 1
' with two installments, and 9202 on branch 2 with one. The test inserts them and writes a
' six-byte temporary file as the PDF. It saves that file for each receivable with branch 1 in the
' data, then reads the installments' blobs back through PdfsGravados. The Finally removes the file
' and both receivables' rows even when an assertion fails.
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Financeiro
Imports Mivorio.Empresarial.Negocios.Financeiro

' jalneMex's Centra_Relatorio_Adicional stores the exported slip's PDF through FinanceiroServico in the
' receivable's installments, of the logged company and branch only.
Public Class BoletoTests

    <Fact>
    Public Sub SalvarPdfBoletoBancoDados_GravaOPdfNasParcelasDoLancamentoDaFilial()
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        Const titulo As String = "INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL) VALUES (?, 1, ?)"
        Const parcela As String = "INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (CD_LANCAMENTO, NR_PARCELA) VALUES (?, ?)"
        ' ExecutarComando fills the ? marks in order, so this is receivable 9201 on branch 1; 9202
        ' below goes on branch 2.
        repositorio.ExecutarComando(titulo, 9201, 1)
        repositorio.ExecutarComando(parcela, 9201, 1)
        repositorio.ExecutarComando(parcela, 9201, 2)
        repositorio.ExecutarComando(titulo, 9202, 2)
        repositorio.ExecutarComando(parcela, 9202, 1)
        Dim pdf = IO.Path.GetTempFileName()
        ' Six bytes, including 0 and 255, so the read-back compares the stored blob byte for byte
        ' rather than as text.
        IO.File.WriteAllBytes(pdf, {37, 80, 68, 70, 0, 255})
        Try
            Dim servico As New FinanceiroServico(repositorio, New BancoContexto())
            Dim dados = Function(lancamento As Integer) New DadosBoleto With {.CaminhoPdf = pdf, .CodigoEmpresa = 1, .CodigoFilial = 1,
                                                                               .CodigoLancamento = lancamento, .TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Lancamento}

            ' The count is the installments written: both of 9201. For 9202 it is 0, because its
            ' title sits on branch 2 while the data asks for branch 1.
            Assert.Equal(2, servico.SalvarPdfBoletoBancoDados(dados(9201)))
            Assert.Equal(0, servico.SalvarPdfBoletoBancoDados(dados(9202)))

            Dim gravados = PdfsGravados(repositorio)
            ' Rows come ordered by receivable and installment. 9202's installment keeps a NULL
            ' blob, which PdfsGravados turns into an empty list after the colon.
            Assert.Equal({"9201:37,80,68,70,0,255", "9201:37,80,68,70,0,255", "9202:"}, gravados)
        Finally
            IO.File.Delete(pdf)
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (9201, 9202)")
            repositorio.ExecutarComando("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO IN (9201, 9202)")
        End Try
    End Sub

    Private Shared Function PdfsGravados(ByVal repositorio As RepositorioBaseEmpresarial) As List(Of String)
        Dim rs As New ADODB.Recordset
        ' Only the Open runs under the lock on the repository's connection; the rows are walked
        ' after the lock is released.
        SyncLock repositorio.Conexao
            rs.Open("SELECT CD_LANCAMENTO, IM_PDF_BOLETO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (9201, 9202) ORDER BY CD_LANCAMENTO, NR_PARCELA", repositorio.Conexao)
        End SyncLock
        Dim lista As New List(Of String)
        Do While Not rs.EOF
            Dim pdf = rs.Fields("IM_PDF_BOLETO").Value
            ' Builds "receivable:bytes", with the bytes joined by commas. For example, 9201 gives
            ' "9201:37,80,68,70,0,255", and a DBNull blob gives "9202:".
            lista.Add(rs.Fields("CD_LANCAMENTO").Value & ":" & If(IsDBNull(pdf), "", String.Join(",", CType(pdf, Byte()))))
            rs.MoveNext()
        Loop
        rs.Close()
        Return lista
    End Function

End Class
