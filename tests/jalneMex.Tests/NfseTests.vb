Imports System.Diagnostics
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports System.Xml
Imports jalneMex

' The test classes of this assembly share jalneMex's one connection (Variaveis.CnBanco): they run
' one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The RPS of a service note as frm_Notas_Faturamento's NFS-e sending builds it (XML_RPS, then
' Assinar_XML into Assinadas, then Grava_XML_DataBase), on rows in PostgreSQL and with a
' self-made certificate in the user's certificate store.
Public Class NfseTests

    Private Const Lancamento As Integer = 9101
    Private Const Cnpj_Filial As String = "11222333000181"

    ' Note 9101 of branch 1 on the NFS-e series (4), its series number left to it as the note window
    ' leaves it: one consulting service (material 9111) of 1000.00 at 5% ISS for customer 4, lot 7.
    Private Shared Function Preparar() As nfse
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.Codigo_Empresa = 1
        Variaveis.Codigo_Filial = 1

        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = ?", Lancamento)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", Lancamento)
        Executar("DELETE FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = ?", "rps_" & Cnpj_Filial & "_15_")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, NR_DOCUMENTO, CD_SERIE_NF, DT_EMISSAO, NR_LOTE_NFSE, VL_SERVICOS) " &
                 "VALUES (?, 1, 1, 4, 15, 4, '2024-03-05 10:20:00', 7, 1000)", Lancamento)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, CD_ITEM, CD_SERVICO, DS_SERVICO, VL_TOTAL, AL_ISS, VL_BASE_ISS, VL_ISS) " &
                 "VALUES (?, 1, 9111, 'CONSULTORIA', 1000, 5, 1000, 50)", Lancamento)
        Return New nfse
    End Function

    Private Shared Function Arquivo(pasta As String) As String
        Return Path.GetDirectoryName(GetType(nfse).Assembly.Location) & "\NFSe\" & pasta & "\rps_" & Cnpj_Filial & "_15_.xml"
    End Function

    Private Shared Sub Rodar(programa As String, argumentos As String, pasta As String)
        Using processo = Process.Start(New ProcessStartInfo(programa, argumentos) With {.WorkingDirectory = pasta, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            processo.StandardOutput.ReadToEnd()
            processo.StandardError.ReadToEnd()
            processo.WaitForExit()
            Assert.Equal(0, processo.ExitCode)
        End Using
    End Sub

    Private Shared ReadOnly Chaves As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "keypairs")
    Private Shared Chaves_Antes As String() = {}

    ' A self-signed signing certificate made with openssl; Mono's certmgr puts its key in the
    ' user's key store, where the certificate store finds it again.
    ' Mono's store does not give back the key of some of the keys openssl makes (about one in
    ' forty, always the same for a key): such a certificate is made again. An expired one
    ' (January 2020) is signed by openssl ca, as req -x509 takes no past dates.
    Private Shared Function Certificado_Teste(Optional vencido As Boolean = False) As X509Certificate2
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_nfse_certificado")
        Directory.CreateDirectory(pasta)
        If Directory.Exists(Chaves) Then Chaves_Antes = Directory.GetFiles(Chaves)
        ' Those an earlier run left go first (its Remover missed them where Mono's store folders My and MY both stand).
        For Each nome In {"MY", "My"}
            Dim antigos As New X509Store(nome, StoreLocation.CurrentUser)
            antigos.Open(OpenFlags.ReadWrite)
            antigos.RemoveRange(antigos.Certificates.Find(X509FindType.FindBySubjectName, "NFSE TESTE jalneMex", False))
            antigos.Close()
        Next
        Dim certificado As X509Certificate2 = Nothing
        For tentativa = 1 To 5
            If vencido Then
                File.WriteAllText(Path.Combine(pasta, "ca.cnf"), "[ca]" & vbLf & "default_ca=d" & vbLf & "[d]" & vbLf & "database=index.txt" & vbLf & "new_certs_dir=." & vbLf & "rand_serial=yes" & vbLf & "policy=p" & vbLf & "default_md=sha256" & vbLf & "x509_extensions=e" & vbLf & "[p]" & vbLf & "commonName=supplied" & vbLf & "[e]" & vbLf & "keyUsage=digitalSignature" & vbLf)
                File.WriteAllText(Path.Combine(pasta, "index.txt"), "")
                Rodar("openssl", "req -new -newkey rsa:2048 -nodes -keyout chave.pem -out req.pem -subj ""/CN=NFSE TESTE jalneMex""", pasta)
                Rodar("openssl", "ca -batch -selfsign -config ca.cnf -keyfile chave.pem -in req.pem -out cert.pem -startdate 20200101000000Z -enddate 20200201000000Z -notext", pasta)
            Else
                Rodar("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout chave.pem -out cert.pem -days 30 -subj ""/CN=NFSE TESTE jalneMex/O=PDV"" -addext keyUsage=digitalSignature", pasta)
            End If
            Rodar("openssl", "pkcs12 -export -in cert.pem -inkey chave.pem -out cert.pfx -passout pass:teste -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1", pasta)
            Rodar("certmgr", "-importKey -c -p teste My cert.pfx", pasta)
            certificado = New X509Certificate2(Path.Combine(pasta, "cert.pfx"), "teste")
            Dim loja As New X509Store("MY", StoreLocation.CurrentUser)
            loja.Open(OpenFlags.ReadWrite)
            loja.Add(certificado)
            loja.Close()
            ' Read back through a store opened afresh, as the program's Busca_X509 does: the store
            ' that added the certificate still holds the key it was given.
            loja = New X509Store("MY", StoreLocation.CurrentUser)
            loja.Open(OpenFlags.ReadOnly)
            Dim guardado = loja.Certificates.Find(X509FindType.FindByThumbprint, certificado.Thumbprint, False)
            loja.Close()
            If guardado.Count > 0 AndAlso guardado(0).HasPrivateKey Then Exit For
            Remover(certificado)
        Next
        Return certificado
    End Function

    Private Shared Sub Remover(certificado As X509Certificate2)
        Dim loja As New X509Store("MY", StoreLocation.CurrentUser)
        loja.Open(OpenFlags.ReadWrite)
        loja.Remove(certificado)
        loja.Close()
        For Each chave In Directory.GetFiles(Chaves).Except(Chaves_Antes)
            File.Delete(chave)
        Next
    End Sub

    ' The series' number (1) and the service's item of the LC 116 list (17.01), not its municipal tax code.
    <Fact>
    Public Sub RPS_GeradoDaNota_AssinadoComOCertificado_VerificaEFicaGravado()
        Dim nfse = Preparar()
        Dim certificado = Certificado_Teste()
        Try
            Executar("INSERT INTO DBO.TBL_SERVICOS_LISTA_SERVICOS (CD_LISTA, DS_CODIGO_LISTA) VALUES (9111, '17.01')")
            Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_LISTA_SERVICO, DS_CODIGO_TRIBUTACAO_NFSE) VALUES (9111, 'CONSULTORIA', 9111, '170101')")
          Using mensagens As New FechaMensagens
            Assert.True(nfse.XML_RPS(CStr(Lancamento), "15", "GINFES", Cnpj_Filial, certificado.Subject, "3550308"))

            Dim gerado As New XmlDocument
            gerado.Load(Arquivo("Geradas"))
            Dim ns As New XmlNamespaceManager(gerado.NameTable)
            ns.AddNamespace("n", "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")
            Dim lote = gerado.SelectSingleNode("/n:EnviarLoteRpsEnvio/n:LoteRps", ns)
            Assert.Equal("L7", lote.Attributes("Id").Value)
            Assert.Equal("7", lote.SelectSingleNode("n:NumeroLote", ns).InnerText)
            Assert.Equal(Cnpj_Filial, lote.SelectSingleNode("n:Cnpj", ns).InnerText)
            Dim rps = lote.SelectSingleNode("n:ListaRps/n:Rps/n:InfRps", ns)
            Assert.Equal("15", rps.SelectSingleNode("n:IdentificacaoRps/n:Numero", ns).InnerText)
            Assert.Equal("1", rps.SelectSingleNode("n:IdentificacaoRps/n:Serie", ns).InnerText)
            Assert.Equal("17.01", rps.SelectSingleNode("n:Servico/n:ItemListaServico", ns).InnerText)
            Assert.Equal("2024-03-05T10:20:00", rps.SelectSingleNode("n:DataEmissao", ns).InnerText)
            Assert.Equal("1000.00", rps.SelectSingleNode("n:Servico/n:Valores/n:ValorServicos", ns).InnerText)
            Assert.Equal("50.00", rps.SelectSingleNode("n:Servico/n:Valores/n:ValorIss", ns).InnerText)
            Assert.Equal("2", rps.SelectSingleNode("n:Servico/n:Valores/n:IssRetido", ns).InnerText)
            Assert.Equal("0.0500", rps.SelectSingleNode("n:Servico/n:Valores/n:Aliquota", ns).InnerText)
            Assert.Equal("CONSULTORIA", rps.SelectSingleNode("n:Servico/n:Discriminacao", ns).InnerText)
            Assert.Equal("22333444000105", rps.SelectSingleNode("n:Tomador/n:IdentificacaoTomador/n:CpfCnpj/n:Cnpj", ns).InnerText)
            Assert.Equal("3550308", rps.SelectSingleNode("n:Tomador/n:Endereco/n:CodigoMunicipio", ns).InnerText)

            Assert.True(nfse.Assinar_XML("15", Arquivo("Geradas"), certificado.Subject, "Assinadas", "Id", 0, Cnpj_Filial) <> "", String.Join(" | ", mensagens.Textos))

            Dim assinado As New XmlDocument With {.PreserveWhitespace = True}
            assinado.Load(Arquivo("Assinadas"))
            Dim assinatura = DirectCast(assinado.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#")(0), XmlElement)
            Assert.Same(assinado.DocumentElement, assinatura.ParentNode)
            ' SignedXml (System.Security) late-bound, as the test project references no System.Security.
            Dim verificacao As Object = Activator.CreateInstance(Type.GetType("System.Security.Cryptography.Xml.SignedXml, System.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"), assinado)
            verificacao.LoadXml(assinatura)
            Assert.Equal("#L7", CStr(verificacao.SignedInfo.References(0).Uri))
            Assert.True(CBool(verificacao.CheckSignature(certificado, True)))

            nfse.Grava_XML_DataBase(CStr(Lancamento), "15", Arquivo("Assinadas"))
            Dim rs As New ADODB.Recordset
            rs.Open("SELECT IM_XML, NR_DOCUMENTO FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = 'rps_" & Cnpj_Filial & "_15_'", Variaveis.CnBanco)
            Assert.False(rs.EOF)
            Assert.Equal(File.ReadAllBytes(Arquivo("Assinadas")), DirectCast(rs.Fields("IM_XML").Value, Byte()))
            Assert.Equal(15, CInt(rs.Fields("NR_DOCUMENTO").Value))
          End Using
        Finally
            Remover(certificado)
            Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = 9111")
            Executar("DELETE FROM DBO.TBL_SERVICOS_LISTA_SERVICOS WHERE CD_LISTA = 9111")
        End Try
    End Sub

    ' A certificate that is not in the store, or is there but expired, signs nothing: the warning
    ' is shown, "" comes back and no file reaches Assinadas.
    <Fact>
    Public Sub Assinar_XML_SemCertificadoNaLoja_NaoAssina()
        Dim nfse = Preparar()
        Assert.True(nfse.XML_RPS(CStr(Lancamento), "15", "GINFES", Cnpj_Filial, "", "3550308"))
        If File.Exists(Arquivo("Assinadas")) Then File.Delete(Arquivo("Assinadas"))

        Dim vencido = Certificado_Teste(True)
        Try
            Using mensagens As New FechaMensagens
                Assert.Equal("", nfse.Assinar_XML("15", Arquivo("Geradas"), "CN=CERTIFICADO AUSENTE", "Assinadas", "Id", 0, Cnpj_Filial))
                Assert.Equal("", nfse.Assinar_XML("15", Arquivo("Geradas"), vencido.Subject, "Assinadas", "Id", 0, Cnpj_Filial))
                Assert.Equal(2, mensagens.Fechadas)
            End Using
        Finally
            Remover(vencido)
        End Try
        Assert.False(File.Exists(Arquivo("Assinadas")))
    End Sub

End Class

' frm_Exportar_Arquivo_Livro_ISS_Eletronico's Betha and IPM books of branch 1, run as its Executar
' button runs it.
Public Class LivroIssTests

    ' Two service notes of October 2025 give, in the Betha book, a taker record each with number,
    ' date and total, and a service record each with its list code, value, city and rate, under the
    ' city hall's and the branch's records; in the IPM book, a master record (10) each with number,
    ' period, branch, taker, date and total, a service record (20) each with list code, rate, value
    ' and city, and a taker record (30) each. The second note's service is a material of the LC 116
    ' list's item 14.01, whose code the books write instead of the note's. The Betha book of the
    ' takers' city, chosen on the screen, is the same book.
    <Fact>
    Public Sub BethaEIpm_GravamCadaNotaDeServicoESeuServico()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1 : Variaveis.Codigo_Filial = 1
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO IN (?, ?)", 9761, 9762)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9761, 9762)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9761)
        Executar("DELETE FROM DBO.TBL_SERVICOS_LISTA_SERVICOS WHERE CD_LISTA = ?", 9761)
        Executar("INSERT INTO DBO.TBL_SERVICOS_LISTA_SERVICOS (CD_LISTA, DS_CODIGO_LISTA) VALUES (?, '14.01')", 9761)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_LISTA_SERVICO) VALUES (?, 'AUDITORIA', ?)", 9761, 9761)
        Executar("UPDATE DBO.TBL_ENDERECO_CIDADES SET NR_CPFCNPJ_PREFEITURA = '12.345.678/0001-95' WHERE CD_CIDADE = 3550308")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, NR_SERIE_NF, VL_TOTAL, CD_MUNICIPIO_SERVICO) " &
                 "VALUES (?, 1, 1, 4, 2, '2025-10-15', 9761, 1, 100, 3550308), (?, 1, 1, 4, 2, '2025-10-20', 9762, 1, 250.5, 3550308)", 9761, 9762)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, CD_ITEM, CD_SERVICO, DS_SERVICO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ISS) " &
                 "VALUES (?, 1, NULL, 'CONSULTORIA', 1, 100, 100, 5), (?, 1, 9761, 'AUDITORIA', 1, 250.5, 250.5, 2)", 9761, 9762)
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_CODIGO_LISTA = '1701' WHERE CD_LANCAMENTO IN (?, ?)", 9761, 9762)
        Dim pasta = Path.Combine(Path.GetTempPath(), "jalneMex_livro_iss")
        If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
        Directory.CreateDirectory(pasta)

        Using New FechaMensagens
            For Each modelo In {0, 1, 2}
                Dim tela As New frm_Exportar_Arquivo_Livro_ISS_Eletronico
                Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
                Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
                Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/10/2025"
                Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/10/2025"
                Campo(Of TextBox)(tela, "txt_Caminho_Arquivo").Text = pasta
                Campo(Of ComboBox)(tela, "cmb_Boleto").SelectedIndex = modelo Mod 2
                If modelo = 2 Then Campo(Of TextBox)(tela, "txt_Cidade").Text = "3550308"
                Campo(Of ComboBox)(tela, "cmb_Considerar_Servico_Aliquota_Zero").SelectedIndex = 0
                Campo(Of ComboBox)(tela, "cmb_GeraLC_CNAE").SelectedIndex = 0
                tela.GetType().GetMethod("btn_Executar_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {Nothing, EventArgs.Empty})
            Next
        End Using
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO IN (?, ?)", 9761, 9762)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (?, ?)", 9761, 9762)
        Executar("DELETE FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = ?", 9761)
        Executar("DELETE FROM DBO.TBL_SERVICOS_LISTA_SERVICOS WHERE CD_LISTA = ?", 9761)
        Executar("UPDATE DBO.TBL_ENDERECO_CIDADES SET NR_CPFCNPJ_PREFEITURA = NULL WHERE CD_CIDADE = 3550308")

        Dim tomador = "22333444000105" & "ESCRITORIO CONTABIL PADRAO".PadRight(50) & "1     "
        Assert.Equal({"012345678000195001", "1P111222333000181" & "MATRIZ".PadRight(50) & "0110202531102025",
                      "2" & tomador & "000009761" & Space(9) & "15102025NN000000000010000D3550308 ", "31701   00000000001000035503080005",
                      "2" & tomador & "000009762" & Space(9) & "20102025NN000000000025050D3550308 ", "314.01  00000000002505035503080002"},
                     File.ReadAllLines(Path.Combine(pasta, "Livro_ISS_Betha.txt")))
        Assert.Equal(File.ReadAllLines(Path.Combine(pasta, "Livro_ISS_Betha.txt")), File.ReadAllLines(Path.Combine(pasta, "Livro_ISS_Betha_CIDADE.txt")))
        Dim prestadorTomador = "10/2025;J;11222333000181;J;22333444000105;"
        Dim tomadorIpm = "30;J;22333444000105;" & "ESCRITORIO CONTABIL PADRAO".PadRight(40) & ";" & "RUA DIREITA".PadRight(40) & ";10    ;" & Space(20) & ";" & "SE".PadRight(20) & ";" &
            "SAO PAULO".PadRight(30) & ";SP;01002000;11-3333-5555;" & Space(12)
        Assert.Equal({"10;1;1;000000000009761   ;" & prestadorTomador & "15/10/2025;000000000000010000;E;" & Space(100),
                      "10;1;1;000000000009762   ;" & prestadorTomador & "20/10/2025;000000000000025050;E;" & Space(100),
                      "20;1;1;000000000009761   ;" & prestadorTomador & "0001701;000005 ;000000000000010000;" & Space(18) & ";" & Space(18) & ";3550308;  ",
                      "20;1;1;000000000009762   ;" & prestadorTomador & "0001401;000002 ;000000000000025050;" & Space(18) & ";" & Space(18) & ";3550308;  ",
                      tomadorIpm, tomadorIpm},
                     File.ReadAllLines(Path.Combine(pasta, "Livro_ISS_IPM.txt")))
    End Sub

End Class
