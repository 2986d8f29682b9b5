Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

''' <summary>
''' The CIDASC/SIGA servers' stand-in of stubs/cidasc, started as ./start.sh modulos starts it, in a
''' folder of its own (its records and request log), on the port the UrlApiCidasc/UrlApiSiga settings name.
''' </summary>
Public NotInheritable Class ServidorCidasc
    Implements IDisposable

    ''' <summary>
    ''' Fixed folder under the temp path; start.sh receives it as its argument, and Registro and
    ''' Parar read registros.json and server.pid from it, so two runs at once on one machine share
    ''' it.
    ''' </summary>
    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "jalneMex_cidasc")
    ''' <summary>
    ''' Five levels up from the test binaries' folder; stubs/cidasc/start.sh must be found under it,
    ''' so the output folder's depth below that root must stay the same.
    ''' </summary>
    Private ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))

    Public Sub New()
        ' Removing the previous run's folder drops its records and pid file, so Registro cannot
        ' match a protocol left over from an earlier run.
        If Directory.Exists(Pasta) Then Directory.Delete(Pasta, True)
        Iniciar()
    End Sub

    ''' <summary>
    ''' Used by the constructor and again by the server-down test to bring the server back.
    ''' </summary>
    Public Sub Iniciar()
        ' ReadToEnd blocks until the script closes its standard output, so Iniciar returns only
        ' after start.sh has finished; script path and folder are each wrapped in double quotes so
        ' a space in either survives bash's argument splitting.
        Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "stubs/cidasc/start.sh") & """ """ & Pasta & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
    End Sub

    Public Sub Parar()
        ' Kills the pid recorded in server.pid; the 0.3 s sleep runs before WaitForExit returns,
        ' giving the process time to go down before the caller sends anything.
        Process.Start("bash", "-c ""kill $(cat '" & Pasta & "/server.pid'); sleep 0.3""").WaitForExit()
    End Sub

    ''' <summary>The record the stand-in keeps under the protocol, as registros.json holds it.</summary>
    Public Function Registro(protocolo As String) As String
        ' The file is read again on each call, so records the server wrote after the last lookup
        ' are seen.
        Dim texto = File.ReadAllText(Path.Combine(Pasta, "registros.json"))
        ' The key must appear exactly as quote, protocol, quote, colon, space, brace; any other
        ' spacing in registros.json makes the lookup miss.
        Dim inicio = texto.IndexOf("""" & protocolo & """: {")
        ' Empty when the protocol is absent, so the callers' Assert.Contains fails instead of
        ' throwing; otherwise the text runs from the key to just before the first closing brace,
        ' e.g. "P1": {"api": "cidasc"} yields "P1": {"api": "cidasc", so only fields of a flat
        ' record can be checked.
        Return If(inicio < 0, "", texto.Substring(inicio, texto.IndexOf("}"c, inicio) - inicio))
    End Function

    ''' <summary>
    ''' xUnit disposes the class fixture after the last test of the class, which stops the server.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Parar()
    End Sub
End Class

' jalneMex's agrochemical screens opened by their tags for company 1, branch 1 (the seed's CIDASC login),
' on movements and prescriptions of our own in the sources (plain tables, db/cidasc.sql): the
' records listed are ticked (Todos) and sent (Executar) to the stand-in, and the protocol each
' answer carries is what the program records.
Public Class CidascTests
    Implements IClassFixture(Of ServidorCidasc)

    ''' <summary>
    ''' The one fixture instance xUnit injects into every test of this class, sharing the running
    ''' server and its folder.
    ''' </summary>
    Private ReadOnly Servidor As ServidorCidasc

    Public Sub New(servidor As ServidorCidasc)
        Me.Servidor = servidor
        ' xUnit builds a new test-class instance per test, so pt-BR is set on the thread before
        ' each test runs.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>
    ''' The list is pasted verbatim into IN (...), e.g. "9301, 9302"; both record kinds and their
    ''' transmitted tables are cleared whichever one the test uses, and it runs before seeding and
    ''' again in Finally.
    ''' </summary>
    Private Shared Sub Limpar(lancamentos As String)
        Executar("DELETE FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE CD_LANCAMENTO IN (" & lancamentos & ")")
        Executar("DELETE FROM DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS WHERE CodigoLancamento IN (" & lancamentos & ")")
        Executar("DELETE FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE CD_LANCAMENTO IN (" & lancamentos & ")")
        Executar("DELETE FROM DBO.SEL_CIDASC_RECEITUARIOS WHERE CodigoLancamento IN (" & lancamentos & ")")
    End Sub

    ' A purchase yesterday and a sale today (the screen lists the last seven days).
    Private Shared Sub Movimentacao(lancamento As Integer, dias As Integer, tipo As String, operacao As String, nota As String, quantidade As String)
        ' dias counts back from today (0 today, 1 yesterday), formatted as yyyy-MM-dd so the
        ' stored date does not depend on the pt-BR culture; company, branch, item and material are
        ' always 1.
        Executar("INSERT INTO DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS (CodigoEmpresa, CodigoFilial, CodigoLancamento, ItemLancamento, CodigoMaterial, DescricaoMaterial, CodigoAgrotoxico, DataOperacao, TipoOperacao, Operacao, NotaFiscal, QuantidadeMovimentada) " &
                 "VALUES (1, 1, ?, 1, 1, 'GLIFOSATO 480 20L', '1234', ?, ?, ?, ?, ?)", lancamento, Date.Today.AddDays(-dias).ToString("yyyy-MM-dd"), tipo, operacao, nota, quantidade)
    End Sub

    Private Shared Sub Receituario(lancamento As Integer, origem As String, numero As Integer, produtor As String)
        ' numero fills both CodigoReceituario and NumeroReceituario; the issue date is always
        ' today, kept as yyyy-MM-dd text.
        Executar("INSERT INTO DBO.SEL_CIDASC_RECEITUARIOS (CodigoEmpresa, CodigoFilial, CodigoLancamento, OrigemLancamento, CodigoReceituario, NumeroReceituario, CodigoMaterial, DescricaoMaterial, Registro, CD_RESPTECNICO, ReponsavelTecnico, CreaSC, DocumentoProdutor, DT_EMISSAO) " &
                 "VALUES (1, 1, ?, ?, ?, ?, 1, 'GLIFOSATO 480 20L', '1234', 3, 'ANA AGRONOMA', 'SC-123456', ?, ?)", lancamento, origem, numero, numero, produtor, Date.Today.ToString("yyyy-MM-dd"))
    End Sub

    Private Shared Function Abrir(tag As String) As Form
        Dim sessao = ConexaoTests.Sessao(tag, "01/12/2026 a 31/12/2026")
        ' From here on Variaveis.CnBanco is the session's connection, replacing the one the test
        ' opened for seeding, so Transmitidos reads through the connection the screen uses.
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' The screen loads without an error box.
        Using mensagens As New FechaMensagens
            sessao.Conectar()
            ' Pumping queued window messages lets work the screen posts while loading run inside
            ' the FechaMensagens scope before its count is checked.
            Application.DoEvents()
            Assert.Equal(0, mensagens.Fechadas)
        End Using
        Return sessao.frm_Pai_Principal.ActiveMdiChild
    End Function

    Private Shared Sub Botao(tela As Form, nome As String)
        ' PerformClick runs the item's click handler synchronously on this thread, so the caller
        ' sees its effects as soon as Botao returns.
        Campo(Of ToolStrip)(tela, "bar_Menu").Items(nome).PerformClick()
    End Sub

    ' Each listed row of ours: launch, its status and message.
    Private Shared Function Linhas(tela As Form, grade As String, lancamentos As Integer()) As String()
        ' Rows are kept in grid order and filtered to the given launch codes; CStr of an empty
        ' cell gives "", so a row not yet sent reads "9301 0 " with a trailing space.
        Return Campo(Of DataGridView)(tela, grade).Rows.Cast(Of DataGridViewRow).
            Where(Function(r) lancamentos.Contains(CInt(r.Cells("CodigoLancamento").Value))).
            Select(Function(r) CStr(r.Cells("CodigoLancamento").Value) & " " & CStr(r.Cells("StatusTransmissao").Value) & " " & CStr(r.Cells("responseError").Value)).ToArray()
    End Function

    ' What the database holds for our launches: launch, protocol, and the source's status.
    Private Shared Function Transmitidos(sql As String) As List(Of String())
        Dim rs As New ADODB.Recordset
        ' A client-side cursor is opened so the rows are fetched to the client before the loop
        ' reads them.
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.Open(sql, Variaveis.CnBanco)
        Dim lista As New List(Of String())
        Do While Not rs.EOF
            ' Only the first three columns of any query are kept, as strings; a NULL in one of
            ' them makes CStr throw, and callers rely on their own ORDER BY to index the list.
            lista.Add({CStr(rs.Fields(0).Value), CStr(rs.Fields(1).Value), CStr(rs.Fields(2).Value)})
            rs.MoveNext()
        Loop
        rs.Close()
        Return lista
    End Function

    <Fact>
    Public Sub Movimentacoes_TransmitidasGravamOProtocoloDoServidor()
        Dim tela As Form = Nothing
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Limpar("9301, 9302")
        Movimentacao(9301, 1, "CO", "E", "4711", "20")
        Movimentacao(9302, 0, "VE", "S", "815", "5")
        Try
            tela = Abrir("FrmTransmitirMovimentacoesAgrotoxicos")
            ' Before sending, both rows are listed with status 0 and no message.
            Assert.Equal({"9301 0 ", "9302 0 "}, Linhas(tela, "dgvMovimentacoes", {9301, 9302}))
            Using New FechaMensagens
                Botao(tela, "btn_Todos")
                Botao(tela, "btn_Executar")
            End Using
            Assert.Equal({"9301 1 Registro Transmitido com Sucesso.", "9302 1 Registro Transmitido com Sucesso."}, Linhas(tela, "dgvMovimentacoes", {9301, 9302}))
            ' The join on launch, item and operation type ties each stored protocol to its source
            ' row, so gravado(2) is the source's own status after sending.
            Dim gravados = Transmitidos("SELECT t.CD_LANCAMENTO, t.DS_PROTOCOLO, m.StatusTransmissao FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS t JOIN DBO.SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS m " &
                                        "ON m.CodigoLancamento = t.CD_LANCAMENTO AND m.ItemLancamento = t.CD_ITEM AND m.TipoOperacao = t.DS_TIPO_OPERACAO WHERE t.CD_LANCAMENTO IN (9301, 9302) ORDER BY 1")
            Assert.Equal(2, gravados.Count)
            For Each gravado In gravados
                Assert.Equal("1", gravado(2))
                ' The protocol the program stored is the key into the server's records file,
                ' proving the server issued it.
                Dim registro = Servidor.Registro(gravado(1))
                Assert.Contains("""codigolancamento"": " & gravado(0), registro)
                Assert.Contains("""api"": ""cidasc""", registro)
            Next
            ' ORDER BY 1 puts 9302, the sale, second, so its record must carry operation type VE.
            Assert.Contains("""tipooperacao"": ""VE""", Servidor.Registro(gravados(1)(1)))
            ' Sent ones leave the list of what is to send.
            Botao(tela, "btn_Pesquisar")
            Assert.Empty(Linhas(tela, "dgvMovimentacoes", {9301, 9302}))
        Finally
            ' tela stays Nothing when Abrir fails, so the form is closed only if it was opened.
            tela?.Close()
            Limpar("9301, 9302")
        End Try
    End Sub

    <Fact>
    Public Sub Receituarios_TransmitidosGravamOProtocoloDoServidor()
        Dim tela As Form = Nothing
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Limpar("9311, 9312")
        Receituario(9311, "NOTA FATURAMENTO", 5501, "123.456.789-09")
        Receituario(9312, "PDV", 5502, "987.654.321-00")
        Try
            tela = Abrir("FrmTransmitirReceituarios")
            Assert.Equal({"9311 0 ", "9312 0 "}, Linhas(tela, "dgvReceituarios", {9311, 9312}))
            Using New FechaMensagens
                Botao(tela, "btn_Todos")
                Botao(tela, "btn_Executar")
            End Using
            Assert.Equal({"9311 1 Registro Transmitido com Sucesso.", "9312 1 Registro Transmitido com Sucesso."}, Linhas(tela, "dgvReceituarios", {9311, 9312}))
            Dim gravados = Transmitidos("SELECT t.CD_LANCAMENTO, t.DS_PROTOCOLO, r.StatusTransmissao FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS t JOIN DBO.SEL_CIDASC_RECEITUARIOS r " &
                                        "ON r.CodigoLancamento = t.CD_LANCAMENTO AND r.NumeroReceituario = t.NR_RECEITUARIO AND r.OrigemLancamento = t.DS_ORIGEM WHERE t.CD_LANCAMENTO IN (9311, 9312) ORDER BY 1")
            Assert.Equal(2, gravados.Count)
            For Each gravado In gravados
                Assert.Equal("1", gravado(2))
                Assert.Contains("""codigolancamento"": " & gravado(0), Servidor.Registro(gravado(1)))
            Next
            ' gravados(1) is 9312 by the ORDER BY, whose producer document is the second seeded
            ' one.
            Assert.Contains("""documentoprodutor"": ""987.654.321-00""", Servidor.Registro(gravados(1)(1)))
        Finally
            tela?.Close()
            Limpar("9311, 9312")
        End Try
    End Sub

    ' A branch integrated with SIGA (its token in TBL_CONFIGURACOES_INTEGRACAO_SIGA) sends the ticked
    ' prescriptions in one batch with that token, and each answer's protocol is recorded.
    <Fact>
    Public Sub ReceituariosSiga_TransmitidosComOTokenDaFilial()
        Dim tela As Form = Nothing
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Limpar("9321, 9322")
        Executar("DELETE FROM DBO.TBL_CONFIGURACOES_INTEGRACAO_SIGA WHERE CD_FILIAL = 1")
        ' Branch 1 gets an active token row, which switches this screen's sending to the SIGA
        ' path.
        Executar("INSERT INTO DBO.TBL_CONFIGURACOES_INTEGRACAO_SIGA (CD_FILIAL, DS_TOKEN, X_ATIVO) VALUES (1, 'token-filial-1', 1)")
        Receituario(9321, "NOTA EMITIDA", 5521, "123.456.789-09")
        Receituario(9322, "PDV", 5522, "987.654.321-00")
        Try
            tela = Abrir("FrmTransmitirReceituarios")
            Using New FechaMensagens
                Botao(tela, "btn_Todos")
                Botao(tela, "btn_Executar")
                ' Unlike the other tests the rows are polled: messages are pumped until both rows
                ' end in "Sucesso." or 20 s pass.
                Dim limite = Date.Now.AddSeconds(20)
                Do While Linhas(tela, "dgvReceituarios", {9321, 9322}).Any(Function(l) Not l.EndsWith("Sucesso.")) AndAlso Date.Now < limite
                    Application.DoEvents()
                Loop
            End Using
            ' Checked after the loop either way, so a timeout shows up as a mismatch in this
            ' assertion.
            Assert.Equal({"9321 1 Registro Transmitido com Sucesso.", "9322 1 Registro Transmitido com Sucesso."}, Linhas(tela, "dgvReceituarios", {9321, 9322}))
            Dim gravados = Transmitidos("SELECT CD_LANCAMENTO, DS_PROTOCOLO, DS_ORIGEM FROM DBO.TBL_RECEITUARIOS_TRANSMITIDOS WHERE CD_LANCAMENTO IN (9321, 9322) ORDER BY 1")
            ' Ordered by launch, 9321 carries NOTA EMITIDA and 9322 PDV, showing each origin is
            ' stored with its protocol.
            Assert.Equal({"NOTA EMITIDA", "PDV"}, gravados.Select(Function(g) g(2)))
            For Each gravado In gravados
                Assert.Contains("""api"": ""siga""", Servidor.Registro(gravado(1)))
            Next
        Finally
            tela?.Close()
            ' The branch's token row is removed so later tests on branch 1 use the CIDASC path
            ' again.
            Executar("DELETE FROM DBO.TBL_CONFIGURACOES_INTEGRACAO_SIGA WHERE CD_FILIAL = 1")
            Limpar("9321, 9322")
        End Try
    End Sub

    ' With the server down the ticked movement turns red with the connection's error and nothing is
    ' recorded; the screen stays in use, and once the server is back the same movement goes.
    <Fact>
    Public Sub Movimentacao_ServidorFora_MostraOErroESegueUsavel()
        Dim tela As Form = Nothing
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Limpar("9331")
        Movimentacao(9331, 0, "VE", "S", "816", "2")
        ' Records whether the server is down so Finally restarts it only then; otherwise later
        ' tests of the class would find it stopped.
        Dim fora = False
        Try
            tela = Abrir("FrmTransmitirMovimentacoesAgrotoxicos")
            ' Stopped after the screen has opened, so only the sending sees the refused
            ' connection.
            Servidor.Parar()
            fora = True
            Using New FechaMensagens
                Botao(tela, "btn_Todos")
                Botao(tela, "btn_Executar")
            End Using
            Dim linha = Linhas(tela, "dgvMovimentacoes", {9331}).Single()
            ' The failed row keeps status 0 and carries the connection error as its message.
            Assert.StartsWith("9331 0 ", linha)
            Assert.Contains("Connection refused", linha)
            Assert.Empty(Transmitidos("SELECT CD_LANCAMENTO, DS_PROTOCOLO, CD_ITEM FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE CD_LANCAMENTO = 9331"))
            ' Iniciar waits for start.sh, so the second click on the same screen goes to a running
            ' server.
            Servidor.Iniciar()
            fora = False
            Using New FechaMensagens
                Botao(tela, "btn_Todos")
                Botao(tela, "btn_Executar")
            End Using
            Assert.Equal({"9331 1 Registro Transmitido com Sucesso."}, Linhas(tela, "dgvMovimentacoes", {9331}))
            ' Exactly one stored row shows the retry recorded the movement once.
            Assert.Single(Transmitidos("SELECT CD_LANCAMENTO, DS_PROTOCOLO, CD_ITEM FROM DBO.TBL_MOVIMENTACOES_AGROTOXICOS_TRANSMITIDOS WHERE CD_LANCAMENTO = 9331"))
        Finally
            If fora Then Servidor.Iniciar()
            tela?.Close()
            Limpar("9331")
        End Try
    End Sub

End Class
