' These tests drive the invoice and till windows from start to finish, then check what those
' windows wrote: database rows, the NF-e and NFC-e XML, their signatures, and the file uploaded
' over FTP. Each body runs through Programa.Executar, records lines with Programa.Anotar and
' VendaTests.AnotarLinhas, and its Fact asserts on the returned list of texts. Window steps are
' registered with NotasTests.Quando or ClientesTests.NaJanela before the action that opens the
' window. The text of each prompt to be answered yes is added to Programa.Sim before the click
' that raises it. Every body undoes its setup in a Finally block: SEFAZ preparation, FTP settings
' and inserted rows.
Imports System.Security.Cryptography.Xml
Imports Xunit

''' <summary>
''' The NF-e XML a note typed in frm_Notas_Faturamento gives (its series, nature, buyer, regime, tax
''' groups, ST and IPI, transport, volumes, observations and order), its signature, its sending and
''' its distribution file sent by FTP; the note window's purchase order and redispatch carrier. The
''' windows are driven as NotasTests drives them, behind the licence check, with SEFAZ on this machine.
''' </summary>
Public Class NfeXmlTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' An FTP server on this machine: each file stored (STOR) is kept with its name.
    Private NotInheritable Class Ftp
        ''' <summary>
        ''' Pairs of bare file name and uploaded content, in arrival order. The listener thread adds
        ''' to this list and the test reads it, so both sides lock it.
        ''' </summary>
        Public ReadOnly Arquivos As New List(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' The fixed port must match DS_ENDERECO_FTP_NFE written in Emitir. If another process
        ''' holds the port, Start in New throws.
        ''' </summary>
        Private ReadOnly Controle As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 18767)

        Public Sub New()
            ' The listener is started before the thread runs, because AcceptTcpClient needs a
            ' started listener.
            Controle.Start()
            ' A background thread does not keep the test process alive if Parar is never reached.
            Dim Tarefa As New Threading.Thread(AddressOf Atender) With {.IsBackground = True}
            Tarefa.Start()
        End Sub

        ''' <summary>
        ''' Serves one client session at a time and sends 220 on connect. It then answers command
        ''' lines until QUIT or the end of the stream, and waits for the next client. Any exception
        ''' ends the whole loop silently through the empty Catch, including the one Parar causes.
        ''' </summary>
        Private Sub Atender()
            Try
                Do
                    Using Cliente = Controle.AcceptTcpClient(), Fluxo = Cliente.GetStream()
                        ' CRLF line endings and AutoFlush make each reply reach the client as one
                        ' complete line at once.
                        Dim Leitor As New IO.StreamReader(Fluxo), Escritor As New IO.StreamWriter(Fluxo) With {.AutoFlush = True, .NewLine = vbCrLf}
                        ' The passive-mode data listener of the current session; it stays Nothing
                        ' until PASV arrives.
                        Dim Dados As Net.Sockets.TcpListener = Nothing
                        Escritor.WriteLine("220 FTP")
                        Do
                            Dim Linha = Leitor.ReadLine()
                            If Linha Is Nothing Then Exit Do
                            ' Everything after the first space, so a name containing spaces stays
                            ' whole; empty when the command has no argument.
                            Dim Argumento = If(Linha.Contains(" "), Linha.Substring(Linha.IndexOf(" ") + 1), "")
                            ' Only the first word is the command, compared in upper case so a
                            ' lower-case command is accepted too.
                            Select Case Linha.Split(" "c)(0).ToUpper()
                                ' Any user name and, on the next line, any password are accepted.
                                Case "USER" : Escritor.WriteLine("331 Senha")
                                Case "PASS" : Escritor.WriteLine("230 Entrou")
                                Case "PWD" : Escritor.WriteLine("257 ""/""")
                                Case "CWD", "TYPE", "OPTS" : Escritor.WriteLine("200 OK")
                                Case "PASV"
                                    ' Port 0 lets the system pick a free port for each transfer.
                                    Dados = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                                    Dados.Start()
                                    Dim Porta = CType(Dados.LocalEndpoint, Net.IPEndPoint).Port
                                    ' The port goes into the reply as two bytes, high then low.
                                    ' For example, port 50000 is sent as 195,80, since 195 × 256 +
                                    ' 80 = 50000.
                                    Escritor.WriteLine("227 Entering Passive Mode (127,0,0,1," & (Porta \ 256) & "," & (Porta Mod 256) & ")")
                                Case "STOR"
                                    Escritor.WriteLine("150 Enviando")
                                    ' STOR relies on an earlier PASV, because Dados is used here.
                                    ' The whole upload is read until the client closes the data
                                    ' connection.
                                    Using Conexao = Dados.AcceptTcpClient(), Entrada As New IO.StreamReader(Conexao.GetStream())
                                        Dim Conteudo = Entrada.ReadToEnd()
                                        SyncLock Arquivos
                                            ' GetFileName drops any directory the client sent, so
                                            ' the key is the bare name that Emitir checks against
                                            ' "-procNFe.xml".
                                            Arquivos.Add(New KeyValuePair(Of String, String)(IO.Path.GetFileName(Argumento), Conteudo))
                                        End SyncLock
                                    End Using
                                    ' The data listener serves one transfer only; each further
                                    ' upload needs a new PASV.
                                    Dados.Stop()
                                    ' The 226 reply is sent only after the file is in Arquivos, so
                                    ' a client that sees completion finds it stored.
                                    Escritor.WriteLine("226 Gravado")
                                Case "QUIT"
                                    Escritor.WriteLine("221 Fim")
                                    Exit Do
                                ' Every command not handled above is refused with 502.
                                Case Else : Escritor.WriteLine("502 Não")
                            End Select
                        Loop
                    End Using
                Loop
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Stopping the control listener makes the blocked AcceptTcpClient throw, which ends
        ''' Atender through its Catch.
        ''' </summary>
        Public Sub Parar()
            Controle.Stop()
        End Sub
    End Class

    ' A note typed for the contributor customer (8451: CNPJ and IE) paid in cash, series 1, freight by
    ' the issuer with the seed's carrier (8452), its purchase order and observations, and saved; a
    ' redispatch carrier given is typed, and typed again, before.
    Private Shared Function Cabecalho(Nota As Form, Ordem As String, Optional Redespacho As String = "") As String
        ' A blank note is started before any field is typed.
        ClientesTests.Tecla(Nota, "Cd_Novo")
        NotasTests.Digitar(Nota, "txt_Cliente", "8451")
        NotasTests.Digitar(Nota, "txt_Carteira", "1")
        NotasTests.Digitar(Nota, "txt_FrPagto", "1")
        NotasTests.Digitar(Nota, "txt_Tipo_NFe", "1")
        NotasTests.Digitar(Nota, "txt_Frete", "0")
        NotasTests.Digitar(Nota, "txt_Transportador", "8452")
        NotasTests.Digitar(Nota, "txt_SerieNF", "1")
        NotasTests.Digitar(Nota, "txt_NrOrdemCompra", Ordem)
        ' The observation is assigned straight to Text rather than typed with Digitar.
        NotasTests.Campo(Nota, "txt_OBS").Text = "ENTREGAR PELA MANHA"
        If Redespacho <> "" Then
            ' Nota_OrdemDeCompraAvisadaERedespachoUmaVezNasObservacoes expects the redispatch line
            ' only once in the observations, even though the carrier is entered repeatedly.
            ClientesTests.Digitar(Nota, "txt_Transportador_Redespacho", Redespacho)
            ClientesTests.Digitar(Nota, "txt_Transportador_Redespacho", Redespacho)
        End If
        ClientesTests.Tecla(Nota, "Cd_Salvar")
        NotasTests.AnotarErros(Nota)
        ' The code the saved note was given; callers reopen the note and query its rows by it.
        Return NotasTests.Campo(Nota, "lbl_Cod").Text
    End Function

    ' Product 20 sold under the ST nature (30): 1 at 20,00, ICMS 12 %, IPI 10 %, ST 18 % at margin 40 %.
    Private Shared Sub Item_ST_IPI(Itens As Form)
        ' A new item row is started in the item window before any field is typed.
        ClientesTests.Tecla(Itens, "Cd_Novo")
        ClientesTests.Digitar(Itens, "txt_Produto", "20")
        ClientesTests.Digitar(Itens, "txt_CME", "30")
        ClientesTests.Digitar(Itens, "txt_Vendedor", "3")
        ClientesTests.Digitar(Itens, "txt_NrQuantidade", "1")
        ClientesTests.Digitar(Itens, "txt_VlUnitario", "20,00")
        ClientesTests.Digitar(Itens, "txt_Aliquota_ICMS", "12")
        ClientesTests.Digitar(Itens, "txt_AliquotaIPI", "10")
        ClientesTests.Digitar(Itens, "txt_AliquotaICMS_ST", "18")
        ClientesTests.Digitar(Itens, "txt_PrMargem_ST", "40")
        ClientesTests.Tecla(Itens, "Cd_Salvar")
        NotasTests.AnotarErros(Itens)
        ' Closing the item window returns control to the note window's item-button click.
        NotasTests.Fechar(Itens)
    End Sub

    Private Shared Function Ler_Xml(Caminho As String) As Xml.XmlDocument
        ' Whitespace is kept, so InnerXml reads the file's contents as stored.
        Dim Documento As New Xml.XmlDocument With {.PreserveWhitespace = True}
        Documento.Load(Caminho)
        Return Documento
    End Function

    ' The note saved with its item, then its volumes typed (species, brand, numbering, quantity,
    ' weights, seals) and saved, and F2's NF-e button: invoiced, signed, sent to SEFAZ and its
    ' distribution file sent to the branch's FTP; the XML's fields are read back.
    Private Shared Sub Emitir(Logon As Form)
        ' Paired with Desfazer_Sefaz in the Finally block.
        NotasTests.Preparar_Sefaz()
        ' The server must be listening before invoicing, so the upload has somewhere to land.
        Dim Servidor As New Ftp()
        ' The branch's FTP settings (its additional data, a row of its own where it has none) point at the server.
        Dim Dados As String = "DBO.TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1"
        ' Records whether the branch had no additional-data row. Cleanup then deletes the row made
        ' here, or only turns its FTP flag off.
        Dim Novos As Boolean = CInt(VendaTests.Banco().Execute("SELECT COUNT(*) FROM " & Dados).Fields(0).Value) = 0
        If Novos Then VendaTests.Banco().Execute("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS (CD_EMPRESA, CD_FILIAL) VALUES (1, 1)")
        ' Replace turns the SELECT's target into "UPDATE … SET … WHERE". The address points at
        ' localhost port 18767, the Ftp listener.
        VendaTests.Banco().Execute("UPDATE " & Dados.Replace(" WHERE", " SET X_GRAVA_XML_NFE_FTP = true, X_ENDERECO_FTP_NFE_CNPJ = false, NR_NOME_ARQUIVOS = 0, DS_ENDERECO_FTP_NFE = 'ftp://localhost:18767', DS_USUARIO_FTP = 'nfe', DS_SENHA_FTP = 'senha' WHERE"))
        Dim Codigo As String = ""
        ' First visit to the note window: a new note is saved and its item added, then the window
        ' is closed.
        NotasTests.Quando("frm_Notas_Faturamento", Sub(Nota)
                                                        Programa.Sim.Add("Salvar Registro?")
                                                        ' Codigo is captured by both handlers; the second
                                                        ' one reopens the note by it.
                                                        Codigo = Cabecalho(Nota, "OC4455")
                                                        ' The item handler is registered before the button
                                                        ' click that opens the item window.
                                                        NotasTests.Quando("frm_Notas_Faturamento_Itens", AddressOf Item_ST_IPI)
                                                        NotasTests.Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                                                        NotasTests.Fechar(Nota)
                                                    End Sub)
        ' Reopened by its code and edited: the volumes the items gave (quantity, weights) typed over.
        Dim Emitida As Action(Of Form) = Sub(Nota)
                                                        ' The code is typed and focus moved to txt_Cliente.
                                                        ' DoEvents lets the note load before Cd_Editar.
                                                        NotasTests.Digitar(Nota, "txt_Codigo", Codigo)
                                                        NotasTests.Campo(Nota, "txt_Cliente").Focus()
                                                        Application.DoEvents()
                                                        ClientesTests.Tecla(Nota, "Cd_Editar")
                                                        NotasTests.Digitar(Nota, "txt_QtdeVolumes", "2")
                                                        NotasTests.Digitar(Nota, "txt_Especie", "CAIXA")
                                                        NotasTests.Digitar(Nota, "txt_Marca", "ACME")
                                                        NotasTests.Digitar(Nota, "txt_NrVolumes", "1 A 2")
                                                        NotasTests.Digitar(Nota, "txt_NrPeso_Liquido", "1,500")
                                                        NotasTests.Digitar(Nota, "txt_NrPeso_Bruto", "2,000")
                                                        NotasTests.Digitar(Nota, "txt_Lacres", "L001, L002")
                                                        ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                        NotasTests.AnotarErros(Nota)
                                                        ' The two prompts of emission are answered yes; the
                                                        ' second contains the note's code, so it is built
                                                        ' from Codigo.
                                                        Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
                                                        Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
                                                        NotasTests.Botao(Nota, "btn_NFE").PerformClick()
                                                        ' Status, total, order and FTP flag are recorded as
                                                        ' one line for the Fact.
                                                        VendaTests.AnotarLinhas("Nfe: ", "SELECT CD_STATUS_NFE_RETORNO, VL_TOTAL, NR_ORDEM_COMPRA, X_GRAVOU_XML_FTP FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
                                                        Dim Chave = CStr(VendaTests.Banco().Execute("SELECT NR_CHAVE_NFE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)
                                                        ' In the 44-digit access key, characters 23 to 25
                                                        ' hold the series, so "001" means series 1.
                                                        Programa.Anotar("Série da chave: " & Chave.Substring(22, 3))
                                                        ' The note's XML is read from the NFe folder under
                                                        ' NotasTests.Pasta, named by its key.
                                                        Dim Nfe = Ler_Xml(IO.Path.Combine(NotasTests.Pasta, "NFe", Chave & "-nfe.xml"))
                                                        Dim Nomes As New Xml.XmlNamespaceManager(Nfe.NameTable)
                                                        ' The NF-e elements are in this namespace, so XPath
                                                        ' needs a prefix bound to it.
                                                        Nomes.AddNamespace("n", "http://www.portalfiscal.inf.br/nfe")
                                                        ' Each entry is parent/n:child, prefixed with //n:
                                                        ' to search anywhere. A node with element children
                                                        ' yields its InnerXml stripped of the namespace
                                                        ' declaration, otherwise its text. So "transp" gives
                                                        ' all its inner markup, while "ide/n:serie" gives
                                                        ' just "1".
                                                        For Each Caminho In {"ide/n:serie", "ide/n:natOp", "ide/n:idDest", "ide/n:finNFe", "ide/n:indFinal", "emit/n:CRT", "dest/n:CNPJ", "dest/n:indIEDest", "dest/n:IE", "imposto/n:ICMS", "imposto/n:IPI",
                                                                             "ICMSTot/n:vBCST", "ICMSTot/n:vST", "ICMSTot/n:vIPI", "ICMSTot/n:vNF", "detPag", "transp", "infAdic", "compra"}
                                                            Programa.Anotar("Xml: " & Caminho & " " & String.Join(" ", Nfe.SelectNodes("//n:" & Caminho, Nomes).Cast(Of Xml.XmlNode).Select(Function(x) If(x.HasChildNodes AndAlso x.FirstChild.NodeType = Xml.XmlNodeType.Element, x.InnerXml.Replace(" xmlns=""http://www.portalfiscal.inf.br/nfe""", ""), x.InnerText))))
                                                        Next
                                                        ' Recorded apart from the other fields, since its
                                                        ' value changes each run and the Fact checks only
                                                        ' its shape.
                                                        Programa.Anotar("dhEmi: " & Nfe.SelectSingleNode("//n:dhEmi", Nomes).InnerText)
                                                        ' The signed copy sits in the Assinadas subfolder,
                                                        ' with "-nfe_sign.xml" after the key.
                                                        Dim Assinado = Ler_Xml(IO.Path.Combine(NotasTests.Pasta, "NFe", "Assinadas", Chave & "-nfe_sign.xml"))
                                                        ' The Algorithm attributes of the first
                                                        ' SignatureMethod and DigestMethod, followed by the
                                                        ' result of NotasTests.Assinatura_Confere for the
                                                        ' key.
                                                        Programa.Anotar("Assinatura: " & String.Join(" ", {"SignatureMethod", "DigestMethod"}.Select(Function(m) CType(Assinado.GetElementsByTagName(m)(0), Xml.XmlElement).GetAttribute("Algorithm"))) & " " & NotasTests.Assinatura_Confere(Chave))
                                                        ' The listener thread appends to this list, so it is
                                                        ' read under the same lock.
                                                        SyncLock Servidor.Arquivos
                                                            For Each Arquivo In Servidor.Arquivos
                                                                Dim Distribuicao As New Xml.XmlDocument
                                                                ' Each stored file is parsed. The line reports
                                                                ' whether its name ends in "-procNFe.xml", its root
                                                                ' name and versao, and its child names. It also
                                                                ' reports whether nProt matches the saved protocol
                                                                ' and chNFe matches the key.
                                                                Distribuicao.LoadXml(Arquivo.Value)
                                                                Programa.Anotar("Ftp: " & Arquivo.Key.EndsWith("-procNFe.xml") & " " & Distribuicao.DocumentElement.Name & " " & Distribuicao.DocumentElement.GetAttribute("versao") & " " &
                                                                                String.Join(" ", Distribuicao.DocumentElement.ChildNodes.Cast(Of Xml.XmlNode).Select(Function(x) x.Name)) & " " &
                                                                                (Distribuicao.GetElementsByTagName("nProt")(0).InnerText = CStr(VendaTests.Banco().Execute("SELECT NR_PROTOCOLO_NFE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)) & " " &
                                                                                (Distribuicao.GetElementsByTagName("chNFe")(0).InnerText = Chave))
                                                            Next
                                                        End SyncLock
                                                        NotasTests.Fechar(Nota)
                                                    End Sub
        ' The first AbrirNotas runs the saving handler. Emitida is then registered, and the second
        ' AbrirNotas runs it.
        Try
            NotasTests.AbrirNotas()
            NotasTests.Quando("frm_Notas_Faturamento", Emitida)
            NotasTests.AbrirNotas()
        Finally
            NotasTests.Relogio.Dispose()
            ' Queued answers are cleared so none remains for a later run.
            Programa.Sim.Clear()
            Servidor.Parar()
            ' Deletes the row created here, or only switches FTP recording off in the branch's
            ' existing row.
            VendaTests.Banco().Execute(If(Novos, "DELETE FROM " & Dados, "UPDATE " & Dados.Replace(" WHERE", " SET X_GRAVA_XML_NFE_FTP = false WHERE")))
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    ' By hand: 20,00 with IPI 10 % (2,00); ST base (20,00 + 2,00) × 1,40 = 30,80, ST 18 % of it less
    ' the own ICMS 12 % of 20,00 (5,54 - 2,40 = 3,14); the note 25,14. The company is in the Simples
    ' Nacional (CRT 1), the nature's CSOSN 202 carries the ST; the customer is an SP contributor.
    <Fact>
    Public Sub Nota_XmlDaNotaComSTIPITransporteEnviadaEDistribuidaPorFtp()
        Dim Textos = Programa.Executar(AddressOf Emitir)
        ' Any recorded error, exception, failure or field line fails the test before the values
        ' are compared.
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Campo: "))
        Assert.Contains("Nfe: CD_STATUS_NFE_RETORNO 100,00, VL_TOTAL 25,14, NR_ORDEM_COMPRA OC4455, X_GRAVOU_XML_FTP True", Textos)
        Assert.Contains("Série da chave: 001", Textos)
        ' Assert.Equal compares sequences, so the XML lines must also come in the order of the
        ' paths in Emitir.
        Assert.Equal({"Xml: ide/n:serie 1", "Xml: ide/n:natOp VENDA MERCADORIA SUBST. TRIBUTARIA", "Xml: ide/n:idDest 1", "Xml: ide/n:finNFe 1", "Xml: ide/n:indFinal 0",
                      "Xml: emit/n:CRT 1", "Xml: dest/n:CNPJ 77888999000181", "Xml: dest/n:indIEDest 1", "Xml: dest/n:IE 110042490114",
                      "Xml: imposto/n:ICMS <ICMSSN202><orig>0</orig><CSOSN>202</CSOSN><modBCST>4</modBCST><pMVAST>40.00</pMVAST><vBCST>30.80</vBCST><pICMSST>18.00</pICMSST><vICMSST>3.14</vICMSST></ICMSSN202>",
                      "Xml: imposto/n:IPI <cEnq>999</cEnq><IPITrib><CST>50</CST><vBC>20.00</vBC><pIPI>10.00</pIPI><vIPI>2.00</vIPI></IPITrib>",
                      "Xml: ICMSTot/n:vBCST 30.80", "Xml: ICMSTot/n:vST 3.14", "Xml: ICMSTot/n:vIPI 2.00", "Xml: ICMSTot/n:vNF 25.14", "Xml: detPag <tPag>01</tPag><vPag>25.14</vPag>",
                      "Xml: transp <modFrete>0</modFrete><transporta><CNPJ>55666777000181</CNPJ><xNome>TRANSPORTADORA PADRAO LTDA</xNome><IE>110042490114</IE><xEnder>RUA TRES, 30</xEnder><xMun>SAO PAULO</xMun><UF>SP</UF></transporta>" &
                      "<vol><qVol>2</qVol><esp>CAIXA</esp><marca>ACME</marca><nVol>1 A 2</nVol><pesoL>1.500</pesoL><pesoB>2.000</pesoB><lacres><nLacre>L001</nLacre></lacres><lacres><nLacre>L002</nLacre></lacres></vol>",
                      "Xml: infAdic <infCpl>ENTREGAR PELA MANHA</infCpl>", "Xml: compra <xPed>OC4455</xPed>"}, Textos.Where(Function(t) t.StartsWith("Xml: ")))
        ' dhEmi must be a date, a T, a time and a UTC offset such as -03:00.
        Assert.Matches("^dhEmi: [0-9-]{10}T[0-9:]{8}[+-][0-9]{2}:[0-9]{2}$", Textos.Single(Function(t) t.StartsWith("dhEmi: ")))
        ' A midnight time would mean only the date was carried, so it is rejected.
        Assert.DoesNotContain("T00:00:00", Textos.Single(Function(t) t.StartsWith("dhEmi: ")))
        Assert.Contains("Assinatura: http://www.w3.org/2000/09/xmldsig#rsa-sha1 http://www.w3.org/2000/09/xmldsig#sha1 True", Textos)
        ' Exactly one file was uploaded: a distribution file holding the NFe and its protocol,
        ' matching the note.
        Assert.Equal({"Ftp: True nfeProc 4.00 NFe protNFe True True"}, Textos.Where(Function(t) t.StartsWith("Ftp: ")))
    End Sub


    ' A note with its purchase order "OC4455" and its redispatch carrier typed (twice) saved with an
    ' item and reopened; edited, the carrier typed again, saved and invoiced; then a second note of the
    ' same customer given the same order.
    Private Shared Sub Ordem_Redespacho(Logon As Form)
        ' No FTP server or settings here; only SEFAZ is prepared, and it is undone in the Finally
        ' block.
        NotasTests.Preparar_Sefaz()
        Dim Codigo As String = ""
        NotasTests.Quando("frm_Notas_Faturamento", Sub(Nota)
                                                        Programa.Sim.Add("Salvar Registro?")
                                                        ' The redispatch carrier is entered in the header,
                                                        ' so the note is saved with it.
                                                        Codigo = Cabecalho(Nota, "OC4455", "8452")
                                                        NotasTests.Quando("frm_Notas_Faturamento_Itens", AddressOf Item_ST_IPI)
                                                        NotasTests.Botao(Nota, "btn_Detalhamento_Itens").PerformClick()
                                                        NotasTests.Fechar(Nota)
                                                    End Sub)
        ' Second visit: the note is reopened by code, the carrier entered again, then invoiced.
        ' The body also starts another note with the same order.
        Dim Faturada As Action(Of Form) = Sub(Nota)
                                              NotasTests.Digitar(Nota, "txt_Codigo", Codigo)
                                              NotasTests.Campo(Nota, "txt_Cliente").Focus()
                                              Application.DoEvents()
                                              ' Shows whether the purchase order survived the save
                                              ' and reload.
                                              Programa.Anotar("Reaberta: " & NotasTests.Campo(Nota, "txt_NrOrdemCompra").Text)
                                              ClientesTests.Tecla(Nota, "Cd_Editar")
                                              ' A third entry of the same carrier, so edits must
                                              ' not add the redispatch line again.
                                              ClientesTests.Digitar(Nota, "txt_Transportador_Redespacho", "8452")
                                              ClientesTests.Tecla(Nota, "Cd_Salvar")
                                              NotasTests.AnotarErros(Nota)
                                              Programa.Sim.Add("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf & "Confirma Continuar Emissão da Nota?")
                                              Programa.Sim.Add("Confirma FATURAR o Lançamento Cód.: " & Codigo & "?")
                                              NotasTests.Botao(Nota, "btn_NFE").PerformClick()
                                              Dim Obs = CStr(VendaTests.Banco().Execute("SELECT DS_OBS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo).Fields(0).Value)
                                              ' Counts occurrences by removed length. For example,
                                              ' two occurrences of the 24-character phrase shorten
                                              ' the text by 48, and 48 \ 24 = 2.
                                              Programa.Anotar("Linhas do redespacho: " & (Obs.Length - Obs.Replace("Transportador Redespacho", "").Length) \ "Transportador Redespacho".Length)
                                              ' A marker, so the Fact can find the line recorded
                                              ' right after it.
                                              Programa.Anotar("Outra nota:")
                                              ClientesTests.Tecla(Nota, "Cd_Novo")
                                              NotasTests.Digitar(Nota, "txt_Cliente", "8451")
                                              ' The repeated order for the same customer is
                                              ' expected to raise a warning, which is recorded as
                                              ' the next line.
                                              ClientesTests.Digitar(Nota, "txt_NrOrdemCompra", "OC4455")
                                              NotasTests.Fechar(Nota)
                                          End Sub
        Try
            NotasTests.AbrirNotas()
            NotasTests.Quando("frm_Notas_Faturamento", Faturada)
            NotasTests.AbrirNotas()
        Finally
            NotasTests.Relogio.Dispose()
            Programa.Sim.Clear()
            NotasTests.Desfazer_Sefaz()
        End Try
    End Sub

    <Fact>
    Public Sub Nota_OrdemDeCompraAvisadaERedespachoUmaVezNasObservacoes()
        Dim Textos = Programa.Executar(AddressOf Ordem_Redespacho)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.StartsWith("Falha: ") OrElse t.StartsWith("Campo: "))
        Assert.Contains("Reaberta: OC4455", Textos)
        Assert.Contains("Linhas do redespacho: 1", Textos)
        ' Position of the marker; the warning must be the line immediately after it.
        Dim Outra = Textos.IndexOf("Outra nota:")
        ' The warning must name the duplicated order and begin to give the other note's code.
        Assert.StartsWith("Ordem de Compra já Informado em Outro Lançamento!" & vbNewLine & "Código Lançamento: ", Textos(Outra + 1))
    End Sub

End Class

''' <summary>
''' The NFC-e of a sale at the till, behind the licence check as VendaCompletaTests sells: the
''' customer's CPF given with a typed address, a surcharge given at the closing, paid part in cash
''' and part in CREDIARIO, issued in contingency (no SEFAZ configured): its payments' codes, its
''' offline QR code, its totals and taxes, its signature and its DANFE's address.
''' </summary>
Public Class NfceXmlTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    ''' <summary>
    ''' Searches nested controls too. Single throws unless exactly one control has the name.
    ''' </summary>
    Private Shared Function Campo(Of T As Control)(f As Form, Nome As String) As T
        Return CType(f.Controls.Find(Nome, True).Single(), T)
    End Function

    Private Shared Sub Vender(Logon As Form)
        ' The till's main window must be shown before any key or barcode reaches it.
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        ' Two units of the seed product at 10,00 each, which gives the 20,00 base the taxes carry.
        VendaCompletaTests.Ler(Principal, "7891234567895", "2")
        ' The sale's number, shown by the till. Val turns it into a number for the SQL filters.
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        ' A subquery for this sale's receivable titles, used only during cleanup.
        Dim Titulo As String = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Val(Cupom)
        Try
            ' Focus is moved through the fields as a user would, so leave handlers run before the
            ' name and address are set.
            ClientesTests.NaJanela("frm_Informar_CPF", Sub(f)
                                                           Campo(Of TextBox)(f, "txt_NrCNPJ").Focus()
                                                           Campo(Of TextBox)(f, "txt_NrCNPJ").Text = "52998224725"
                                                           Campo(Of Button)(f, "btn_Confirmar").Focus()
                                                           Campo(Of TextBox)(f, "txt_Nome").Focus()
                                                           Campo(Of TextBox)(f, "txt_Endereco").Focus()
                                                           Campo(Of TextBox)(f, "txt_Nome").Text = "JOSE DA SILVA"
                                                           Campo(Of TextBox)(f, "txt_Endereco").Text = "RUA DAS FLORES 10, JARDIM, 01234-000"
                                                           Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                                       End Sub)
            ' The CPF handler is already registered when these keys are sent.
            VendaCompletaTests.Pressionar(Principal, (Keys.Shift Or Keys.I))
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            ' The value option with 1,00 gives the surcharge that must appear in vOutro.
            ClientesTests.NaJanela("frm_Acrescimos", Sub(f)
                                                         Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                         Campo(Of TextBox)(f, "txt_Acrescimo").Text = "1,00"
                                                         Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                                     End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F7)
            VendaCompletaTests.Pagar(Principal, "1 - ", "11,00")
            ' The instalment window opened by the CREDIARIO payment is handled before that payment
            ' is sent, and its instalments are generated.
            ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(f) ClientesTests.Menu(f, "btn_GerarParcelas"))
            VendaCompletaTests.Pagar(Principal, "3 - ", "10,00")
            ' PostgreSQL's substring with a pattern returns the first capture group. The fields
            ' are the payments, the QR text after "p=", the day of dhEmi and the DigestValue.
            VendaTests.AnotarLinhas("NFC-e: ", "SELECT NR_TIPO_NFE, substring(IM_XML from '<pag>(.*)</pag>') AS DS_PAG, substring(IM_XML from 'p=([^\]]*)\]') AS DS_QRCODE, " &
                                    "substring(IM_XML from '<dhEmi>[0-9]{4}-[0-9]{2}-([0-9]{2})') AS NR_DIA, substring(IM_XML from '<DigestValue>([^<]*)</DigestValue>') AS DS_DIGEST FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
            ' The signature covers the exact text, so whitespace must be kept for CheckSignature
            ' to pass.
            Dim Xml As New Xml.XmlDocument With {.PreserveWhitespace = True}
            Xml.LoadXml(CStr(VendaTests.Banco().Execute("SELECT IM_XML FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom).Fields(0).Value))
            Dim Verificacao As New SignedXml(Xml)
            ' The first Signature element in the XML digital signature namespace is loaded for
            ' checking.
            Verificacao.LoadXml(CType(Xml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), Xml.XmlElement))
            ' The inner XML of the first element with that name, stripped of the namespace
            ' declaration.
            Dim Nfe = Function(Nome As String) Xml.GetElementsByTagName(Nome)(0).InnerXml.Replace(" xmlns=""http://www.portalfiscal.inf.br/nfe""", "")
            Programa.Anotar("Impostos: " & Nfe("imposto"))
            ' vOutro, vNF, and whether dhCont equals dhEmi. Also the QR code's address before "?"
            ' and urlChave.
            Programa.Anotar("Total: " & Nfe("vOutro") & " " & Nfe("vNF") & " " & (Nfe("dhCont") = Nfe("dhEmi")) & " " & Xml.GetElementsByTagName("qrCode")(0).InnerText.Split("?"c)(0) & " " & Nfe("urlChave"))
            ' CheckSignature with no argument verifies against the key carried in the signature's
            ' KeyInfo.
            Programa.Anotar("Assinatura: " & Verificacao.SignatureMethod & " " & Verificacao.SignedInfo.References(0).DigestMethod & " " & Verificacao.CheckSignature())
            ' The DANFE row shows where the typed address was stored.
            VendaTests.AnotarLinhas("Danfe: ", "SELECT DS_CLIENTE, DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, NR_NUMERO_CLIENTE, NR_CEP_CLIENTE FROM DBO.TMP_NFE_DANFE WHERE CD_LANCAMENTO = " & Cupom)
        Finally
            ' Dependent rows go first. Titulo still finds the titles here, because they are
            ' deleted only in the next loop.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO IN (" & Titulo & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_LANCAMENTO IN (" & Titulo & ")")
            Next
            ' Children of the sale are deleted before TBL_PDV itself.
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    ' Each payment under its form's code (cash 01, the store's credit 05); the offline QR code
    ' carries the key, version 2, the environment, the issue's day, vNF, the DigestValue in
    ' hexadecimal, the token and the hash; the DANFE prints the typed address alone. The surcharge is
    ' in vOutro and vNF (21,00, what was paid); the item has its nature's (1) CSOSN 500, origin 0 and
    ' PIS/COFINS CST 49; dhCont is dhEmi; the QR code and urlChave name the seed's SP consultation pages.
    <Fact>
    Public Sub NFCe_PagamentosQrCodeDeContingenciaEEnderecoDigitado()
        Dim Textos = Programa.Executar(AddressOf Vender)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        ' Single fails unless exactly one NFC-e line was recorded.
        Dim Nfce = Textos.Single(Function(t) t.StartsWith("NFC-e: "))
        ' Cash is 01 and the store's credit 05, in the order paid.
        Assert.StartsWith("NFC-e: NR_TIPO_NFE 9,00, DS_PAG <detPag><tPag>01</tPag><vPag>11.00</vPag></detPag><detPag><tPag>05</tPag><vPag>10.00</vPag></detPag>, DS_QRCODE ", Nfce)
        ' The capture groups are the QR text, the day of issue and the DigestValue.
        Dim Partes = Text.RegularExpressions.Regex.Match(Nfce, "DS_QRCODE ([^,]*), NR_DIA ([0-9]{2}), DS_DIGEST (.*)$").Groups
        Dim QrCode = Partes(1).Value.Split("|"c)
        ' The offline QR code has eight fields, separated by "|".
        Assert.Equal(8, QrCode.Length)
        Assert.Matches("^[0-9]{44}$", QrCode(0))
        ' Fields 2 to 6. The digest is compared as the hexadecimal of its base64 text's ASCII
        ' bytes; "AB" would become "4142".
        Assert.Equal({"2", "2", Partes(2).Value, "21.00", BitConverter.ToString(Text.Encoding.ASCII.GetBytes(Partes(3).Value)).Replace("-", "")}, QrCode.Skip(1).Take(5))
        ' The last field is a 40-digit hexadecimal hash, the size of a SHA-1 digest. The token
        ' before it is not checked.
        Assert.Matches("^[0-9A-F]{40}$", QrCode(7))
        Assert.Contains("Assinatura: http://www.w3.org/2000/09/xmldsig#rsa-sha1 http://www.w3.org/2000/09/xmldsig#sha1 True", Textos)
        Assert.Contains("Impostos: <ICMS><ICMSSN500><orig>0</orig><CSOSN>500</CSOSN></ICMSSN500></ICMS><PIS><PISOutr><CST>49</CST><vBC>20.00</vBC><pPIS>0.00</pPIS><vPIS>0.00</vPIS></PISOutr></PIS>" &
                        "<COFINS><COFINSOutr><CST>49</CST><vBC>20.00</vBC><pCOFINS>0.00</pCOFINS><vCOFINS>0.00</vCOFINS></COFINSOutr></COFINS>", Textos)
        Assert.Contains("Total: 1.00 21.00 True https://www.homologacao.nfce.fazenda.sp.gov.br/qrcode https://www.homologacao.nfce.fazenda.sp.gov.br/consulta", Textos)
        Assert.Contains("Danfe: DS_CLIENTE JOSE DA SILVA, DS_ENDERECO_CLIENTE RUA DAS FLORES 10, JARDIM, 01234-000, DS_BAIRRO_CLIENTE , NR_NUMERO_CLIENTE , NR_CEP_CLIENTE ", Textos)
    End Sub

    ' The seed's product 1 (UN, F, nature 1 of CFOP 5.405) and a cheese of our own, sold by the kilo
    ' (KG), taxed at 18 % (T) under nature 20 (CFOP 5102, PIS/COFINS 49) and with the combined
    ' PIS/COFINS CST 01 and no COFINS CST of its own: 1 at 10,00 and 1,5 kg at 30,00, 5,50 off the sale,
    ' paid in cash; the items' rows, units, CFOPs and the cheese's taxes in the NFC-e are read back.
    Private Shared Sub Vender_Unidade_CFOP(Logon As Form)
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        ' The cheese is a copy of product 28 with only the listed columns changed. It is made in a
        ' temporary table and then inserted, so every other column matches 28.
        For Each Comando In {"INSERT INTO DBO.TBL_MATERIAIS_UNIDADE (CD_UNIDADE, DS_UNIDADE, DS_ABREVIATURA) VALUES (9651, 'QUILOGRAMA', 'KG')",
                             "CREATE TEMP TABLE QUEIJO AS SELECT * FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 28",
                             "UPDATE QUEIJO SET CD_MATERIAL = 9651, DS_MATERIAL = 'QUEIJO MUSSARELA', CD_CODBARRA = '7891234569653', CD_UNIDADE = 9651, VL_VENDA = 30, CD_CME_DUF = 20, " &
                             "CD_SITTRIBUTARIA_PIS_COFINS_SAIDA = 1, CD_SITTRIBUTARIA_COFINS_SAIDA = 0",
                             "INSERT INTO DBO.TBL_MATERIAIS SELECT * FROM QUEIJO", "DROP TABLE QUEIJO"}
            VendaTests.Banco().Execute(Comando)
        Next
        VendaCompletaTests.Ler(Principal, "7891234567895")
        ' The cheese is sold by weight, 1,5 kg, which the NFC-e must carry as quantity 1.5000.
        VendaCompletaTests.Ler(Principal, "7891234569653", "1,5")
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        Try
            ' F5 brings up the discount window, which the registered handler fills with 5,50 by
            ' value.
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            ClientesTests.NaJanela("frm_Descontos", Sub(f)
                                                        Campo(Of RadioButton)(f, "X_DescValor").Checked = True
                                                        Campo(Of TextBox)(f, "txt_Desconto").Text = "5,50"
                                                        Campo(Of Button)(f, "btn_Confirmar").PerformClick()
                                                    End Sub)
            VendaCompletaTests.Pressionar(Principal, Keys.Control Or Keys.F4)
            ' 49,50 is the 55,00 of both items less the 5,50 discount.
            VendaCompletaTests.Pagar(Principal, "1 - ", "49,50")
            ' The rows are ordered by item, so the Fact can compare them as a sequence.
            VendaTests.AnotarLinhas("Item: ", "SELECT CD_ITEM, DS_UNIDADE, DS_CFOP, VL_TOTAL, VL_DESCONTO_RATEADO, VL_BASE_ICMS, VL_ICMS FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & Cupom & " ORDER BY CD_ITEM")
            Dim Xml As New Xml.XmlDocument
            Xml.LoadXml(CStr(VendaTests.Banco().Execute("SELECT IM_XML FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom).Fields(0).Value))
            For Each Item As Xml.XmlElement In Xml.GetElementsByTagName("det")
                ' CFOP, commercial unit, quantity and tax unit of each det, in document order.
                Programa.Anotar("Det: " & String.Join(" ", {"CFOP", "uCom", "qCom", "uTrib"}.Select(Function(n) Item.GetElementsByTagName(n)(0).InnerText)))
            Next
            ' Index 1 is the second item's imposto, the cheese's.
            Programa.Anotar("Impostos: " & Xml.GetElementsByTagName("imposto")(1).InnerXml.Replace(" xmlns=""http://www.portalfiscal.inf.br/nfe""", ""))
        Finally
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
            ' Stock rows, then the product, then the unit, so each delete runs after the rows that
            ' reference it are gone.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = 9651")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 9651")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = 9651")
        End Try
    End Sub

    ' Each item in its product's unit and its nature's CFOP (5405 under substitution). By hand: the
    ' 5,50 off 55,00 is 1,00 on the 10,00 and 4,50 on the 45,00 of cheese, whose ICMS base is then
    ' 40,50 and its ICMS 18 % of it, 7,29; the item under substitution has none. COFINS follows the
    ' product's combined CST 01 as PIS does, before its nature's 49.
    <Fact>
    Public Sub NFCe_UnidadeCfopDaNaturezaEIcmsDosItens()
        Dim Textos = Programa.Executar(AddressOf Vender_Unidade_CFOP)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: "))
        ' The second item's 45,00 is 1,5 × 30,00. The item under substitution keeps a zero ICMS
        ' base.
        Assert.Equal({"Item: CD_ITEM 1,00, DS_UNIDADE UN, DS_CFOP 5.405, VL_TOTAL 10,00, VL_DESCONTO_RATEADO 1,00, VL_BASE_ICMS 0,00, VL_ICMS 0,00",
                      "Item: CD_ITEM 2,00, DS_UNIDADE KG, DS_CFOP 5102, VL_TOTAL 45,00, VL_DESCONTO_RATEADO 4,50, VL_BASE_ICMS 40,50, VL_ICMS 7,29"}, Textos.Where(Function(t) t.StartsWith("Item: ")))
        ' qCom has four decimals, so 1,5 kg appears as 1.5000.
        Assert.Equal({"Det: 5405 UN 1.0000 UN", "Det: 5102 KG 1.5000 KG"}, Textos.Where(Function(t) t.StartsWith("Det: ")))
        Assert.Contains("Impostos: <ICMS><ICMSSN102><orig>0</orig><CSOSN>102</CSOSN></ICMSSN102></ICMS><PIS><PISAliq><CST>01</CST><vBC>40.50</vBC><pPIS>0.00</pPIS><vPIS>0.00</vPIS></PISAliq></PIS>" &
                        "<COFINS><COFINSAliq><CST>01</CST><vBC>40.50</vBC><pCOFINS>0.00</pCOFINS><vCOFINS>0.00</vCOFINS></COFINSAliq></COFINS>", Textos)
    End Sub

End Class
