' Tests the SAT CF-e and NFC-e import screen at two depths. The first test parses a single-receipt
' batch file directly through Ler_XML_CFe and checks the object tree it returns. The other tests
' open the screen inside a session, fill its fields, click its execute button, and then query the
' sales, item and financial rows it wrote. Each run is wrapped in FechaMensagens, whose Fechadas
' count and Textos list are asserted. The two import tests seed rows first and remove them in
' Finally blocks, keyed by the access-key prefix and by fixed codes.
Imports System.IO
Imports System.Windows.Forms
Imports jalneMex

' Reading a SAT CF-e batch file as frm_Importar_NFCeSAT's import does (Ler_XML_CFe) before the
' receipts are written to the sales tables.
Public Class NFCeSATTests

    ''' <summary>
    ''' The reader returns this value as chCFe even though the file carries it as the Id attribute
    ''' "CFe" &amp; Chave, so the prefix is stripped on reading.
    ''' </summary>
    Private Const Chave As String = "35240111222333000181590000123450000123456789"

    <Fact>
    Public Sub Ler_XML_CFe_LoteComUmCupom_LeIdentificacaoDestinatarioItensTotaisEPagamentos()
        ' The file has a fixed name in the temp folder, so each run overwrites the previous one.
        Dim arquivo = Path.Combine(Path.GetTempPath(), "jalneMex_cfe.xml")
        File.WriteAllText(arquivo,
            "<envCFe><LoteCFe><CFe><infCFe Id=""CFe" & Chave & """ versao=""0.07"">" &
            "<ide><cUF>35</cUF><mod>59</mod><nserieSAT>900001234</nserieSAT><nCFe>000123</nCFe><dEmi>20240115</dEmi><hEmi>101500</hEmi></ide>" &
            "<emit><CNPJ>11222333000181</CNPJ><xNome>EMPRESA PADRAO LTDA</xNome><enderEmit><xMun>SAO PAULO</xMun></enderEmit><IE>ISENTO</IE></emit>" &
            "<dest><CPF>12345678909</CPF><xNome>JOAO</xNome></dest>" &
            "<det nItem=""1""><prod><cProd>7</cProd><xProd>ARROZ</xProd><CFOP>5102</CFOP><qCom>2.0000</qCom><vUnCom>5.00</vUnCom><vProd>10.00</vProd><vItem>10.00</vItem></prod>" &
            "<imposto><ICMS><ICMS00><Orig>0</Orig><CST>00</CST><pICMS>18.00</pICMS></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
            "<total><ICMSTot><vICMS>1.80</vICMS><vProd>10.00</vProd><vDesc>0.00</vDesc></ICMSTot><vCFe>10.00</vCFe><vCFeLei12741>1.50</vCFeLei12741></total>" &
            "<pgto><MP><cMP>01</cMP><vMP>20.00</vMP></MP><vTroco>10.00</vTroco></pgto>" &
            "<infAdic><infCpl>VOLTE SEMPRE</infCpl></infAdic></infCFe></CFe></LoteCFe></envCFe>")

        ' One CFe inside LoteCFe should yield exactly one entry in cupomFiscalEletronico, which
        ' Assert.Single checks.
        Dim cupons = New frm_Importar_NFCeSAT().Ler_XML_CFe(arquivo).cupomFiscalEletronico

        Dim cupom = Assert.Single(cupons)
        Assert.Equal(Chave, cupom.chCFe)
        Dim infCFe = cupom.infCFe_
        ' The XML has no status element, so "6000" is a value the reader fills in itself.
        Assert.Equal("6000", infCFe.status)
        ' ide, emit and total come back typed more generally and are cast to the form's nested
        ' classes to reach their fields.
        Dim ide = DirectCast(infCFe.ide, frm_Importar_NFCeSAT.CFeInfCFeIde_)
        Assert.Equal("000123", ide.nCFe)
        Assert.Equal("20240115", ide.dEmi)
        Assert.Equal("EMPRESA PADRAO LTDA", DirectCast(infCFe.emit, frm_Importar_NFCeSAT.CFeInfCFeEmit_).xNome)
        ' numDoc takes its value from the CPF element of dest.
        Assert.Equal("12345678909", infCFe.dest.numDoc)
        Dim item = Assert.Single(infCFe.det_)
        Assert.Equal("5102", item.produto_.CFOP)
        Assert.Equal("10.00", item.produto_.vItem)
        ' imposto.Item holds whichever tax group was read, and IcmsNormaleST holds the ICMS
        ' variant. Here both casts must succeed for the ICMS00 item.
        Dim icms = Assert.IsType(Of nMivorio.SATCFe.CFe.CFeInfCFeDetImpostoICMS)(item.imposto.Item)
        Assert.Equal("18.00", Assert.IsType(Of nMivorio.SATCFe.CFe.CFeInfCFeDetImpostoICMSICMS00)(icms.IcmsNormaleST).pICMS)
        Dim total = DirectCast(infCFe.total, frm_Importar_NFCeSAT.CFeInfCFeTotal_)
        Assert.Equal("1.80", total.icmsTot.vICMS)
        Assert.Equal("1.50", total.vCFeLei12741)
        ' The change value sits at pgto level, yet it comes back on the single payment entry:
        ' 20.00 paid for a 10.00 receipt gives the 10.00 asserted below.
        Dim pagamento = Assert.Single(infCFe.MPComTroco)
        Assert.Equal("20.00", pagamento.vMP)
        Assert.Equal("10.00", pagamento.vTroco)
        Assert.Equal("VOLTE SEMPRE", infCFe.infAdic.infCpl)
    End Sub

    ' The import screen, opened as the host opens it, reads the orders' and requisitions' settings
    ' of the company and branch without an error message.
    <Fact>
    Public Sub Abrir_LeConfiguracoesDePedidosERequisicoesSemErro()
        ' With pt-BR culture, the period text "01/10/2025 a 31/10/2025" and the decimal values are
        ' parsed and formatted with day-first dates and comma decimals.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim sessao = ConexaoTests.Sessao("frm_Importar_NFCeSAT", "01/10/2025 a 31/10/2025")
        ' The program's shared connection must be the session's, so that Executar and the screen
        ' work on the same database.
        Variaveis.CnBanco = sessao.CnBanco_Principal
        ' This gives company 1, branch 1 a requisition settings row for the screen to read when it
        ' opens. The row is removed again below.
        Executar("INSERT INTO DBO.SEL_CONFIGURACOES_REQUISICAO (CD_EMPRESA, CD_FILIAL, NR_GERAR_PRODUTOS_FICHA_TECNICA) VALUES (1, 1, 2)")
        Dim mensagens As New FechaMensagens
        Using mensagens
            ' The screen is opened inside the Using so that any message raised while it loads is
            ' counted.
            sessao.Conectar()
        End Using
        ' The row is deleted before the assertions, so a failing assertion does not leave it
        ' behind.
        Executar("DELETE FROM DBO.SEL_CONFIGURACOES_REQUISICAO WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")

        Assert.Equal("frm_Importar_NFCeSAT", sessao.frm_Pai_Principal.ActiveMdiChild.Name)
        ' A count of zero means the screen raised no message while reading its settings.
        Assert.Equal(0, mensagens.Fechadas)
        sessao.frm_Pai_Principal.Close()
    End Sub

    ' Two SAT CF-e of the folder, imported from the screen as the host opens it: the anonymous
    ' consumer's (no CPF) goes to the till's default customer (the seed's CONSUMIDOR FINAL), the
    ' other to the customer of its CPF; the ICMS00 item keeps its ICMS base (the item's value).
    <Fact>
    Public Sub Importar_CupomSemCpfEComCpf_GravaCadaUmComSeuCliente()
        ' This is the prefix both receipts' Ids share; the queries and cleanup filter on "CFe" &
        ' Chave & "%" so they touch only these rows.
        Const Chave As String = "352611112223330001815900090012929"
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim sessao = ConexaoTests.Sessao("frm_Importar_NFCeSAT", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        IO.Directory.CreateDirectory(Path.Combine("C:", "nMivorioEmp")) ' the ERP's folder, where the import writes its summary
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_cfe_cpf")
        ' The folder is emptied first so files from an earlier run are not imported again.
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        ' Receipt "1" has an empty dest and receipt "2" has a CPF. Their nCFe values 929291 and
        ' 929292 set the order of the check query.
        For Each cupom In {"1", "2"}
            File.WriteAllText(Path.Combine(pasta, "cfe" & cupom & ".xml"),
                "<envCFe><LoteCFe><CFe><infCFe Id=""CFe" & Chave & "9291" & cupom & "2"" versao=""0.07"">" &
                "<ide><cUF>35</cUF><mod>59</mod><nserieSAT>900001234</nserieSAT><nCFe>92929" & cupom & "</nCFe><dEmi>20261113</dEmi><hEmi>101500</hEmi><tpAmb>2</tpAmb></ide>" &
                "<emit><CNPJ>11222333000181</CNPJ><xNome>EMPRESA PADRAO LTDA</xNome><enderEmit><xMun>SAO PAULO</xMun></enderEmit><IE>ISENTO</IE></emit>" &
                If(cupom = "1", "<dest></dest>", "<dest><CPF>92929292929</CPF></dest>") &
                "<det nItem=""1""><prod><cProd>2</cProd><cEAN>7891234567901</cEAN><xProd>REFRIGERANTE LATA</xProd><CFOP>5102</CFOP><uCom>UN</uCom><qCom>1.0000</qCom><vUnCom>5.00</vUnCom><vProd>5.00</vProd><vItem>5.00</vItem></prod>" &
                "<imposto><ICMS><ICMS00><Orig>0</Orig><CST>00</CST><pICMS>18.00</pICMS></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
                "<total><ICMSTot><vICMS>0.90</vICMS><vProd>5.00</vProd><vDesc>0.00</vDesc><vOutro>0.00</vOutro></ICMSTot><vCFe>5.00</vCFe><vCFeLei12741>0.00</vCFeLei12741></total>" &
                "<pgto><MP><cMP>01</cMP><vMP>5.00</vMP></MP><vTroco>0.00</vTroco></pgto></infCFe></CFe></LoteCFe></envCFe>")
        Next
        ' The customer's CPF is stored formatted, while the XML carries the same digits
        ' unformatted. The expected row shows the sale linked to entity 9292 with the formatted
        ' value.
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, DS_ENDERECO, CD_CIDADE, X_ATIVO, X_CLIENTE) VALUES (?, 'CLIENTE CFE 2929', '929.292.929-29', 'RUA C', 3550308, 1, 1)", 9292)
        ' Payment form 9292 is seeded for this run and deleted in Finally.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO (CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_TIPO_PAGAMENTO, X_ATIVO) VALUES (?, 'A VISTA SAT 2929', 0, 1)", 9292)
        ' Printer 2 is the one chosen on the screen below; its SAT flag is set here and reset in
        ' Finally.
        Executar("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_SAT_CFE = true WHERE CD_IMPRESSORA = ?", 2)
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Campo(Of ComboBox)(tela, "cmb_CadastraProduto").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_GeraFinanceiro").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmbTipoPagamento").SelectedIndex = 0
                ' File type index 1 is used here, and index 0 in the NFC-e test below.
                Campo(Of ComboBox)(tela, "cmb_TipoArquivoImportar").SelectedIndex = 1
                For Each caixa In {"txt_Natureza", "txt_Natureza_ST"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                ' This must match the printer whose SAT flag was set above.
                Campo(Of TextBox)(tela, "txt_Impressora").Text = "2"
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                ' Only the last message is checked, so intermediate messages do not fail the test.
                Assert.Equal("Importação dos arquivos concluído!", mensagens.Textos.Last())
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim cupons As New ADODB.Recordset
            ' Each sale is read with its customer, its CPF/CNPJ and the sum of its items' ICMS
            ' bases, ordered by receipt number so receipt 1 comes first.
            cupons.Open("SELECT CD_CLIENTE, NR_CPFCNPJ, (SELECT SUM(I.VL_BASE_ICMS) FROM DBO.TBL_PDV_ITENS I WHERE I.CD_PDV = P.CD_PDV) FROM DBO.TBL_PDV P WHERE NR_CHAVE_NFE LIKE 'CFe" & Chave & "%' ORDER BY NR_CUPOM_FISCAL", Variaveis.CnBanco)
            Dim lidos As New List(Of String)
            Do Until cupons.EOF
                lidos.Add(cupons.Fields("CD_CLIENTE").Value & " " & cupons.Fields("NR_CPFCNPJ").Value & " " & cupons.Fields(2).Value)
                cupons.MoveNext()
            Loop
            ' Receipt 1 has no CPF, so it gets customer 2 with 000.000.000-00. Receipt 2 gets
            ' 9292. Each base is the item's 5.00, shown as 5,0000 under pt-BR.
            Assert.Equal({"2 000.000.000-00 5,0000", "9292 929.292.929-29 5,0000"}, lidos)
        Finally
            ' This runs even when an assertion fails, so the shared printer row is always
            ' restored.
            Executar("UPDATE DBO.TBL_PDV_IMPRESSORAS SET X_SAT_CFE = false WHERE CD_IMPRESSORA = ?", 2)
            ' Ledger entries and items are found through TBL_PDV's CD_PDV, so they must be deleted
            ' before the sales. Deleting the sales first would leave them unmatched.
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?)", "CFe" & Chave & "%")
            Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?)", "CFe" & Chave & "%")
            Executar("DELETE FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?", "CFe" & Chave & "%")
            Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9292)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = ?", 9292)
        End Try
    End Sub

    ' Two NFC-e of the till's folder (nfeProc with SEFAZ's authorisation), imported from the screen
    ' as the host opens it with its NFC-e option, then, in a second run of the same screen, the
    ' cancellation event of the second and the cancelled nfeProc (cStat 101) of a third: the sales
    ' keep their protocol and digest, the cancelled ones turn to status 4 with their reason and their
    ' cancellation protocol; the first's cash goes to a ledger entry and its card, and its debit
    ' card whose default form is inactive, to receivables of their own beside manual ones (no sale,
    ' CD_PDV 0).
    <Fact>
    Public Sub Importar_DuasNFCeECancelamento_GravaCuponsECancelaOSegundo()
        ' Each note's key is this prefix & "7390" & nota & "1", and its nNF is 7390 & nota, for
        ' example 73901.
        Const Chave As String = "3526111122233300018165002000"
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim sessao = ConexaoTests.Sessao("frm_Importar_NFCeSAT", "01/11/2026 a 30/11/2026")
        Variaveis.CnBanco = sessao.CnBanco_Principal
        IO.Directory.CreateDirectory(Path.Combine("C:", "nMivorioEmp"))
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_nfce")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)
        ' This is the NF-e namespace; every nfeProc and the cancellation event are written in it.
        Const Nfe As String = "xmlns=""http://www.portalfiscal.inf.br/nfe"""
        ' Note 1 is paid with tPag 01 6.00, tPag 03 3.00 and tPag 04 1.00, which adds up to its
        ' vNF of 10.00. Notes 2 and 3 each have a single 10.00 payment. The third minute digit of
        ' dhEmi follows nota.
        For Each nota In {"1", "2", "3"}
            File.WriteAllText(Path.Combine(pasta, "nfce" & nota & ".xml"),
                "<nfeProc " & Nfe & " versao=""4.00""><NFe><infNFe Id=""NFe" & Chave & "7390" & nota & "1"" versao=""4.00"">" &
                "<ide><cUF>35</cUF><cNF>1</cNF><natOp>VENDA</natOp><mod>65</mod><serie>1</serie><nNF>7390" & nota & "</nNF><dhEmi>2026-11-13T10:1" & nota & ":00-03:00</dhEmi><tpAmb>2</tpAmb></ide>" &
                "<emit><CNPJ>11222333000181</CNPJ><xNome>EMPRESA PADRAO LTDA</xNome><IE>ISENTO</IE></emit>" &
                "<det nItem=""1""><prod><cProd>2</cProd><cEAN>7891234567901</cEAN><xProd>REFRIGERANTE LATA</xProd><NCM>22021000</NCM><CFOP>5102</CFOP><uCom>UN</uCom><qCom>2.0000</qCom><vUnCom>5.00</vUnCom><vProd>10.00</vProd><indTot>1</indTot></prod>" &
                "<imposto><ICMS><ICMS00><orig>0</orig><CST>00</CST><vBC>10.00</vBC><pICMS>18.00</pICMS><vICMS>1.80</vICMS></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
                "<total><ICMSTot><vBC>10.00</vBC><vICMS>1.80</vICMS><vBCST>0.00</vBCST><vST>0.00</vST><vProd>10.00</vProd><vDesc>0.00</vDesc><vNF>10.00</vNF></ICMSTot></total>" &
                "<transp><modFrete>9</modFrete></transp><pag><detPag><tPag>01</tPag><vPag>" & If(nota = "1", "6.00</vPag></detPag><detPag><tPag>03</tPag><vPag>3.00</vPag></detPag><detPag><tPag>04</tPag><vPag>1.00", "10.00") & "</vPag></detPag></pag></infNFe></NFe>" &
                "<protNFe versao=""4.00""><infProt><tpAmb>2</tpAmb><verAplic>SP_NFE_PL009_V4</verAplic><chNFe>" & Chave & "7390" & nota & "1</chNFe><dhRecbto>2026-11-13T10:20:00-03:00</dhRecbto>" &
                "<nProt>13526000073900" & nota & "</nProt><digVal>RElHRVNU" & nota & "</digVal><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo></infProt></protNFe></nfeProc>")
        Next
        ' These manual ledger and receivable rows have CD_PDV 0 and document 7390. They must
        ' survive the import and appear as the two "7390 25,0000" lines in the result.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS (CD_PDV, NR_DOCUMENTO, DS_REFERENTE, VL_ENTRADA) VALUES (0, ?, 'LANCAMENTO MANUAL', 25)", 7390)
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER (CD_PDV, NR_DOCUMENTO, CD_EMPRESA, CD_FILIAL, VL_TITULO) VALUES (0, ?, 1, 1, 25)", 7390)
        ' Form 7390 is inactive (X_ATIVO 0) and has NR_TIPO_PADRAO_IMPORTACAO 4. Even so, note 1's
        ' tPag 04 amount still reaches a receivable, as "73901 1,0000" expects.
        Executar("INSERT INTO DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO (CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_TIPO_PAGAMENTO, X_ATIVO, NR_TIPO_PADRAO_IMPORTACAO) VALUES (?, 'DEBITO', 1, 0, 4)", 7390)
        ' This is note 3 as cancelled: its protocol becomes 135260000739903 and its cStat becomes
        ' 101. It is written only for the second run.
        Dim cancelada = File.ReadAllText(Path.Combine(pasta, "nfce3.xml")).Replace("<nProt>135260000739003", "<nProt>135260000739903").Replace("<cStat>100</cStat><xMotivo>Autorizado o uso da NF-e", "<cStat>101</cStat><xMotivo>Cancelamento de NF-e homologado")
        Dim lidos As New List(Of String)
        Try
            Using mensagens As New FechaMensagens
                sessao.Conectar()
                Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
                Campo(Of ComboBox)(tela, "cmb_CadastraProduto").SelectedIndex = 0
                ' Index 1 here, where financial rows are asserted, against index 0 in the SAT
                ' test.
                Campo(Of ComboBox)(tela, "cmb_GeraFinanceiro").SelectedIndex = 1
                Campo(Of ComboBox)(tela, "cmbTipoPagamento").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_TipoArquivoImportar").SelectedIndex = 0
                ' The nature, ST nature and printer fields all get code 1.
                For Each caixa In {"txt_Natureza", "txt_Natureza_ST", "txt_Impressora"}
                    Campo(Of TextBox)(tela, caixa).Text = "1"
                Next
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("Importação dos arquivos concluído!", mensagens.Textos.Last())
                ' The first run's files are removed so the second run reads only the cancelled
                ' nfeProc and the cancellation event.
                For Each arquivo In Directory.GetFiles(pasta, "*.xml")
                    File.Delete(arquivo)
                Next
                File.WriteAllText(Path.Combine(pasta, "nfce3.xml"), cancelada)
                ' The event's chNFe is note 2's key. Its xJust and its retEvento nProt are what
                ' the second sale's row must show afterwards.
                File.WriteAllText(Path.Combine(pasta, Chave & "73902" & "1_Canc.xml"),
                    "<procEventoNFe " & Nfe & " versao=""1.00""><evento versao=""1.00""><infEvento Id=""ID110111" & Chave & "7390211""><cOrgao>35</cOrgao><tpAmb>2</tpAmb><CNPJ>11222333000181</CNPJ>" &
                    "<chNFe>" & Chave & "73902" & "1</chNFe><dhEvento>2026-11-13T11:00:00-03:00</dhEvento><tpEvento>110111</tpEvento><nSeqEvento>1</nSeqEvento><verEvento>1.00</verEvento>" &
                    "<detEvento versao=""1.00""><descEvento>Cancelamento</descEvento><nProt>1352600007390002</nProt><xJust>CLIENTE DESISTIU DA COMPRA</xJust></detEvento></infEvento></evento>" &
                    "<retEvento versao=""1.00""><infEvento><tpAmb>2</tpAmb><cStat>135</cStat><chNFe>" & Chave & "73902" & "1</chNFe><tpEvento>110111</tpEvento><nProt>135260000739902</nProt></infEvento></retEvento></procEventoNFe>")
                Campo(Of ToolStrip)(tela, "bar_Menu").Items("btn_Executar").PerformClick()
                Assert.Equal("Importação dos arquivos concluído!", mensagens.Textos.Last())
                ' Four messages are counted across both runs of the same screen.
                Assert.Equal(4, mensagens.Fechadas)
                tela.Close()
                sessao.frm_Pai_Principal.Close()
            End Using
            Dim cupons As New ADODB.Recordset
            cupons.Open("SELECT NR_CUPOM_FISCAL, CD_STATUS, VL_TOTAL_CUPOM, NR_PROTOCOLO_NFE, DS_DIGEST_VALUE_NFE, DS_MOTIVO_CANCELAMENTO, NR_PROTOCOLO_NFE_CANCELAMENTO, (SELECT SUM(I.NR_QUANTIDADE) FROM DBO.TBL_PDV_ITENS I WHERE I.CD_PDV = P.CD_PDV) " &
                        "FROM DBO.TBL_PDV P WHERE NR_CHAVE_NFE LIKE '" & Chave & "%' ORDER BY NR_CUPOM_FISCAL", Variaveis.CnBanco)
            Do Until cupons.EOF
                ' Appending "" turns null fields into empty text. That is why note 1's row has
                ' consecutive spaces where the reason and the cancellation protocol are empty.
                lidos.Add(String.Join(" ", Enumerable.Range(0, 8).Select(Function(i) CStr(cupons.Fields(i).Value & ""))))
                cupons.MoveNext()
            Loop
            ' Ledger amounts and receivable values are put in one list, ordered by document and
            ' then amount, for the manual 7390 rows and the three notes.
            Dim diario = Variaveis.CnBanco.Execute("SELECT NR_DOCUMENTO, VL_ENTRADA FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO IN (7390, 73901, 73902, 73903) " &
                                                   "UNION ALL SELECT NR_DOCUMENTO, VL_TITULO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_DOCUMENTO IN (7390, 73901, 73902, 73903) ORDER BY 1, 2")
            Do Until diario.EOF
                lidos.Add(diario.Fields(0).Value & " " & diario.Fields(1).Value)
                diario.MoveNext()
            Loop
        Finally
            ' The manual ledger row is deleted by its document number because its CD_PDV of 0
            ' matches no sale.
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE NR_DOCUMENTO = ?", 7390)
            ' Parcels are found through their receivables, so they must go before the receivables
            ' are deleted.
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_DOCUMENTO IN (?, ?))", 7390, 73901)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE NR_DOCUMENTO IN (?, ?)", 7390, 73901)
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?)", Chave & "%")
            Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (SELECT CD_PDV FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?)", Chave & "%")
            Executar("DELETE FROM DBO.TBL_PDV WHERE NR_CHAVE_NFE LIKE ?", Chave & "%")
            Executar("DELETE FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = ?", 7390)
        End Try
        ' This is checked after Finally, so cleanup has already run. Note 1 keeps status 2. Note 2
        ' turns to status 4 with the event's reason and protocol. Note 3 turns to status 4 with
        ' its xMotivo and 135260000739903, and keeps 135260000739003 as its authorisation
        ' protocol. The list shows note 1's 1, 3 and 6 and no rows for notes 2 or 3.
        Assert.Equal({"73901 2 10,0000 135260000739001 RElHRVNU1   2,0000", "73902 4 10,0000 135260000739002 RElHRVNU2 CLIENTE DESISTIU DA COMPRA 135260000739902 2,0000",
                      "73903 4 10,0000 135260000739003 RElHRVNU3 Cancelamento de NF-e homologado 135260000739903 2,0000", "7390 25,0000", "7390 25,0000", "73901 1,0000", "73901 3,0000", "73901 6,0000"}, lidos)
    End Sub

End Class
