' Drives the point-of-sale program's fiscal windows end to end and checks what they show, send and
' record. Most scenarios are Private Shared Subs that take the logon form, seed rows, register
' handlers through ClientesTests.NaJanela for the windows they expect, click a main-window menu
' item, then write results with Programa.Anotar or VendaTests.AnotarLinhas and put the database
' back in a Finally block. Each Fact hands one scenario to Programa.Executar, or to No_Caixa_SAT,
' which rewrites config_pdv.xml around that call, and asserts on the returned lines. Scenarios
' that reach SEFAZ first start Sefaz, a local HttpListener that stores the last request body in
' the Shared Pedido field.
Imports Xunit

''' <summary>
''' frm_NFCe_Gerenciamento behind the licence check (Programa): its search lists the NFC-e receipts
''' of the period typed in, read through Set_Data_Pesquisa and the OLE DB stand-in.
''' </summary>
Public Class NFCeGerenciamentoTests
    Implements IClassFixture(Of ImpressoraNoStandIn), IClassFixture(Of CertificadoNoUsuario)

    ''' <summary>
    ''' The logon form it receives is not used. The scenario opens frm_NFCe_Gerenciamento directly
    ''' rather than through the main menu, so the company and branch the window reads must be set by
    ''' hand first.
    ''' </summary>
    Private Shared Sub Listar(Logon As Form)
        ' The program's assembly is reached through a public type, so types the tests cannot see
        ' can be looked up by their full name.
        Dim Programa_ = GetType(prj_PDV.frm_Principal).Assembly
        Dim Variaveis = Programa_.GetType("prj_PDV.Variaveis")
        ' Variaveis' fields are Shared, hence SetValue with Nothing as the instance. Both are set
        ' to 1 so the search runs for company 1 and branch 1, matching the rows inserted below.
        Variaveis.GetField("Codigo_Empresa").SetValue(Nothing, 1)
        Variaveis.GetField("Codigo_Filial").SetValue(Nothing, 1)
        ' The program's own open connection, read from the Shared field CnBanco, so rows written
        ' here are seen by the window's queries.
        Dim Banco = CType(Programa_.GetType("prj_PDV.ConexaoBd").GetField("CnBanco").GetValue(Nothing), ADODB.Connection)
        ' Rows left by an interrupted earlier run are dropped first, so the INSERT below does not
        ' collide with existing CD_PDV values.
        Banco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990002, 990003)")
        ' Till 1 is the seed's NFC-e till; the second receipt falls outside the period.
        Banco.Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO) VALUES (990002, 1, 1, 1, 77, '2024-03-05'), (990003, 1, 1, 1, 78, '2024-04-05')")
        Try
            ' Created and shown on its own, without the main window; Show brings the controls up
            ' so the boxes and the button respond as in use.
            Dim Tela As New prj_PDV.frm_NFCe_Gerenciamento
            Tela.Show()
            ' Controls.Find with True also searches nested containers, and the first match is
            ' taken. The period is March only: 990002, dated inside it, qualifies and 990003,
            ' dated in April, does not, so the grid should hold receipt 77 alone.
            Tela.Controls.Find("txt_DtInicial", True)(0).Text = "01/03/2024"
            Tela.Controls.Find("txt_DtFinal", True)(0).Text = "31/03/2024"
            ' PerformClick runs the Click handler synchronously, so the grid is filled by the time
            ' the loop reads it.
            CType(Tela.Controls.Find("btn_Pesquisar", True)(0), Button).PerformClick()
            For Each Linha As DataGridViewRow In CType(Tela.Controls.Find("dgv_Pesquisa", True)(0), DataGridView).Rows
                ' Each row's receipt number is written with the prefix that the Fact filters on.
                Programa.Anotar("Cupom " & CStr(Linha.Cells("NR_CUPOM_FISCAL").Value))
            Next
            Tela.Close()
        Finally
            ' Runs even when the window throws, so the two seeded sales never carry over into
            ' other tests.
            Banco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990002, 990003)")
        End Try
    End Sub

    <Fact>
    Public Sub Pesquisa_ListaCuponsDoPeriodo()
        Dim Textos = Programa.Executar(AddressOf Listar)
        ' Only lines starting with 'Cupom ' are compared. Assert.Equal on sequences demands
        ' exactly one element, so a second listed receipt, such as 78 from outside the period,
        ' fails the test.
        Assert.Equal({"Cupom 77"}, Textos.Where(Function(t) t.StartsWith("Cupom ")))
    End Sub

    ' The SEFAZ web service (an outside server) answered here: the request's body is kept and the
    ' voiding of the range is granted with a protocol.
    Private Shared Pedido As String = ""

    ''' <summary>
    ''' Starts an HttpListener on a fixed local port and points the branch's web-service address at
    ''' it. The listener is returned so the caller can Stop it in its Finally. Every request gets
    ''' the same reply: Resposta wrapped inside nfeResultMsg in a SOAP 1.2 Envelope and Body. The
    ''' body of the latest request overwrites the Shared Pedido, which the scenarios read after
    ''' their menu click.
    ''' </summary>
    Private Shared Function Sefaz(Resposta As String) As Net.HttpListener
        Dim Servico As New Net.HttpListener()
        ' A fixed prefix, so only one listener can run at a time. Each caller stops its own
        ' listener before the next scenario starts another.
        Servico.Prefixes.Add("http://localhost:18791/")
        Servico.Start()
        ' Declared as Nothing first so the lambda can refer to itself when it re-arms the
        ' listener.
        Dim Atender As AsyncCallback = Nothing
        Atender = Sub(Resultado)
                      ' Stop completes the pending BeginGetContext by calling this callback.
                      ' Returning once the listener has stopped keeps EndGetContext from being
                      ' called on it.
                      If Not Servico.IsListening Then Return
                      Dim Contexto = Servico.EndGetContext(Resultado)
                      ' Re-armed before this request is handled, so a following request is
                      ' accepted while this one is being answered.
                      Servico.BeginGetContext(Atender, Nothing)
                      ' The whole request body is kept as text; the assertions search it for
                      ' elements such as nNFIni, idLote and Signature.
                      Pedido = New IO.StreamReader(Contexto.Request.InputStream).ReadToEnd()
                      Dim Corpo = Text.Encoding.UTF8.GetBytes("<soap12:Envelope xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body><nfeResultMsg>" & Resposta & "</nfeResultMsg></soap12:Body></soap12:Envelope>")
                      Contexto.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
                      ' Closing the response sends it; no status code is set, so the default 200
                      ' goes out.
                      Contexto.Response.Close()
                  End Sub
        ' Starts the first wait here; every later wait is started by the callback itself.
        Servico.BeginGetContext(Atender, Nothing)
        ' The listener answers any path under its prefix, so this one row also serves the
        ' transmission scenarios. Callers delete it in their Finally with CD_FILIAL IS NOT NULL.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE (CD_EMPRESA, CD_FILIAL, DS_URL) VALUES (1, 1, 'http://localhost:18791/NfeInutilizacao')")
        Return Servico
    End Function

    ' Fiscal, NFC-e, Inutilizar: the range 10 to 12 of series 1 typed in and sent with the window's
    ' button; SEFAZ grants it.
    Private Shared Sub Inutilizar(Logon As Form)
        ' The main window must be shown because the scenario works through its menu.
        Programa.Principal().Show()
        ' The voiding reply has status 102, its reason text, and the protocol number that the
        ' window should show and the table should keep.
        Dim Servico = Sefaz("<retInutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><infInut><tpAmb>2</tpAmb><cStat>102</cStat><xMotivo>Inutilizacao de numero homologado</xMotivo><nProt>142240000000017</nProt></infInut></retInutNFe>")
        ' Registered before the menu click that opens frm_NFCe_Inutilizacao. The handler types
        ' series 1, numbers 10 to 12 and a justification, then presses the toolbar button.
        ClientesTests.NaJanela("frm_NFCe_Inutilizacao", Sub(f)
                                                            ClientesTests.Digitar(f, "txt_Serie", "1")
                                                            ClientesTests.Digitar(f, "txt_NrInicial", "10")
                                                            ClientesTests.Digitar(f, "txt_NrFinal", "12")
                                                            ClientesTests.Digitar(f, "txt_Justificativa", "NUMERACAO PULADA PELO SISTEMA")
                                                            ' The button is an item of the ToolStrip bar_Menu,
                                                            ' looked up by name in Items. ToolStripItems are not
                                                            ' Controls, so Controls.Find cannot reach it
                                                            ' directly.
                                                            CType(f.Controls.Find("bar_Menu", True).Single(), ToolStrip).Items("btn_Inutilizar").PerformClick()
                                                            ' Read after the click, so it holds what the window
                                                            ' shows once SEFAZ's reply has been processed.
                                                            Programa.Anotar("Protocolo: " & ClientesTests.Texto(f, "ed_Protocolo"))
                                                        End Sub)
        Try
            ' Membro fetches the menu item from the main window; clicking it opens the window and
            ' runs the handler above.
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_NFCe_Inutilizar"), ToolStripMenuItem).PerformClick()
            ' Read after the window has finished, so it holds the body of the last request the
            ' listener took.
            Programa.Anotar("Pedido: " & Pedido)
            ' Writes every voided range in the table, not only this one; the Finally empties the
            ' table so the next run starts clean.
            VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_MODELO, DS_SERIE, NR_INICIAL, NR_FINAL, NR_PROTOCOLO FROM DBO.TBL_NFCE_INUTILIZADAS")
        Finally
            ' Stopped before the rows are deleted, which frees the port for the next scenario's
            ' listener.
            Servico.Stop()
            ' Removes the address row that Sefaz inserted.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_FILIAL IS NOT NULL")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NFCE_INUTILIZADAS")
        End Try
    End Sub

    <Fact>
    Public Sub Inutilizacao_EnviaAFaixaEGravaOProtocolo()
        Dim Textos = Programa.Executar(AddressOf Inutilizar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' The request must hold the typed range in adjacent nNFIni and nNFFin elements, and a
        ' Signature element, so the payload was signed before it was sent.
        Assert.Contains(Textos, Function(t) t.StartsWith("Pedido: ") AndAlso t.Contains("<nNFIni>10</nNFIni><nNFFin>12</nNFFin>") AndAlso t.Contains("<Signature"))
        Assert.Contains("102 - Inutilizacao de numero homologado", Textos)
        ' The row as AnotarLinhas writes it: numeric columns have two decimals and a comma
        ' separator, so 10 becomes '10,00', and text columns appear as stored.
        Assert.Contains("Gravado: DS_MODELO 65, DS_SERIE 1, NR_INICIAL 10,00, NR_FINAL 12,00, NR_PROTOCOLO 142240000000017", Textos)
        Assert.Contains("Protocolo: 142240000000017", Textos)
    End Sub

    ' A button of a window's tool bars clicked.
    Private Shared Sub Clicar(Janela As Form, Nome As String)
        ' Toolbar buttons are ToolStripItems and not Controls, so they are reached through the
        ' form's property of that name, which Visual Basic generates for WithEvents fields. The
        ' Public and NonPublic instance flags cover either access level. An unknown name makes
        ' GetProperty return Nothing, and the call then fails with a null reference.
        CType(Janela.GetType().GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Janela), ToolStripItem).PerformClick()
    End Sub

    ' The day's NFC-e authorised by SEFAZ: its receipt on till 1 and its signed XML kept on it and
    ' by its key, as nfe.XML_NFCe leaves them.
    Private Const Chave As String = "42261211222333000181650010000000801000000801"

    ''' <summary>
    ''' Seeds one authorised NFC-e for today on till 1 and files its XML in the file store under the
    ''' key, so the export windows have something to find. The minimal XML holds only the Id built
    ''' from Chave and receipt number 80.
    ''' </summary>
    Private Shared Sub Cupom_Do_Dia()
        Dim Xml = "<NFe xmlns=""http://www.portalfiscal.inf.br/nfe""><infNFe versao=""4.00"" Id=""NFe" & Chave & """><ide><nNF>80</nNF></ide></infNFe></NFe>"
        ' CURRENT_DATE in both dates puts the sale in a search for today. Status 100 with its text
        ' marks it authorised, and IM_XML carries the same XML that goes into the store.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO, DT_CUPOM_FISCAL, CD_STATUS_NFE_RETORNO, DS_STATUS_RETORNO_NFE, NR_CHAVE_NFE, VL_TOTAL_CUPOM, IM_XML) VALUES (990004, 1, 1, 1, 80, CURRENT_DATE, CURRENT_DATE, 100, 'Autorizado o uso da NF-e', '" & Chave & "', 25.5, '" & Xml & "')")
        Dim Arquivo As New ADODB.Recordset
        ' The recordset serves only as an updatable cursor on the table, dynamic with pessimistic
        ' locking, so AddNew can insert a row whose IM_XML receives a byte array.
        Arquivo.Open("SELECT * FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = '" & Chave & "'", VendaTests.Banco(), ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
        Arquivo.AddNew()
        Arquivo.Fields("NR_CHAVE_ACESSO").Value = Chave
        ' Stored as UTF-8 bytes; the export later writes this content to disk.
        Arquivo.Fields("IM_XML").Value = Text.Encoding.UTF8.GetBytes(Xml)
        ' Update commits the new row; Close then releases the cursor and its lock.
        Arquivo.Update()
        Arquivo.Close()
    End Sub

    ' Fiscal, NFC-e, Gerenciamento de Arquivos: the day searched, every receipt ticked and their XML
    ' written to a folder of the user's.
    Private Shared Sub Exportar(Logon As Form)
        ' Shown first so that Exportar_Do_Dia can click its menu.
        Programa.Principal().Show()
        ' The seeded sale and file are removed by the Finally below, matched by CD_PDV 990004 and
        ' by Chave.
        Cupom_Do_Dia()
        Try
            For Each Arquivo In Exportar_Do_Dia()
                ' Each file is written with its name and full text; the Fact expects exactly one,
                ' named after the key.
                Programa.Anotar("Arquivo: " & IO.Path.GetFileName(Arquivo) & " " & IO.File.ReadAllText(Arquivo))
            Next
            ' Only the final date typed: the search runs without a period.
            For Each Arquivo In Exportar_Do_Dia("")
                ' Only the names are kept here; the Fact checks that the day's file is among them
                ' even though earlier receipts were listed too.
                Programa.Anotar("Sem data inicial: " & IO.Path.GetFileName(Arquivo))
            Next
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = 990004")
            ' The stored file row is matched by the same key that Cupom_Do_Dia wrote.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO = '" & Chave & "'")
        End Try
    End Sub

    ''' <summary>
    ''' Opens Fiscal, NFC-e, Gerenciamento de Arquivos and searches from Inicial (today when
    ''' omitted) to today. It ticks receipts, exports their XML into a fresh temp folder and returns
    ''' the paths found there. Nothing and '' behave differently: If() replaces only Nothing, so ''
    ''' leaves the initial date blank.
    ''' </summary>
    Private Shared Function Exportar_Do_Dia(Optional Inicial As String = Nothing) As String()
        Dim Destino = IO.Path.Combine(IO.Path.GetTempPath(), "pdv_nfce_xml")
        ' Deleted before each export, so the returned list holds only this call's files and never
        ' one left by an earlier call or run.
        If IO.Directory.Exists(Destino) Then IO.Directory.Delete(Destino, True)
        ClientesTests.NaJanela("frm_NFCe_Gerenciamento_Arquivo_XML", Sub(f)
                                                                         ' Dates are typed as dd/MM/yyyy. For example,
                                                                         ' Inicial '' gives an empty initial date and today
                                                                         ' as the final date.
                                                                         ClientesTests.Digitar(f, "txt_DtInicial", If(Inicial, Format(Date.Today, "dd/MM/yyyy")))
                                                                         ClientesTests.Digitar(f, "txt_DtFinal", Format(Date.Today, "dd/MM/yyyy"))
                                                                         ' The search runs through the Cd_Pesquisar toolbar
                                                                         ' key; btn_Todos then ticks every listed row.
                                                                         ClientesTests.Tecla(f, "Cd_Pesquisar")
                                                                         Clicar(f, "btn_Todos")
                                                                         ' Ticks are reset row by row only when Inicial was
                                                                         ' passed. Contingencia's call passes none and keeps
                                                                         ' every tick from btn_Todos.
                                                                         If Inicial IsNot Nothing Then
                                                                             ' Without a period every earlier receipt is listed too: only the day's one stays ticked.
                                                                             For Each Linha As DataGridViewRow In CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView).Rows
                                                                                 ' The X_GERAR cell receives True only where
                                                                                 ' NR_CHAVE_NFE equals the constant Chave, so only
                                                                                 ' the sale seeded by Cupom_Do_Dia stays selected.
                                                                                 Linha.Cells("X_GERAR").Value = (Linha.Cells("NR_CHAVE_NFE").Value.ToString() = Chave)
                                                                             Next
                                                                         End If
                                                                         ' The target folder is typed straight into the box,
                                                                         ' so no folder dialog opens.
                                                                         f.Controls.Find("txt_Diretorio", True).Single().Text = Destino
                                                                         ' ckXML selects XML as the kind of file to generate.
                                                                         CType(f.Controls.Find("ckXML", True).Single(), CheckBox).Checked = True
                                                                         ' The confirmation's text goes into Programa.Sim for
                                                                         ' this click and is removed right after, so the
                                                                         ' answer does not apply to later prompts.
                                                                         Programa.Sim.Add("Confirma Geração dos Arquivos?")
                                                                         Clicar(f, "btn_Executar")
                                                                         Programa.Sim.Clear()
                                                                     End Sub)
        ' The handler above runs when this click opens the window. By the time the click returns,
        ' the export has finished and the folder can be listed.
        CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE"), ToolStripMenuItem).PerformClick()
        ' Only the top level of the folder is listed; files in subfolders are not returned.
        Return IO.Directory.GetFiles(Destino)
    End Function

    <Fact>
    Public Sub ArquivoXML_ExportaOsCuponsDoDia()
        Dim Textos = Programa.Executar(AddressOf Exportar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' The window's success message also comes back among the returned lines.
        Assert.Contains("Arquivos Gerados com Sucesso.", Textos)
        Assert.Contains("Sem data inicial: " & Chave & "-procNFe.xml", Textos)
        ' Equal requires exactly one file in the dated run, named '<key>-procNFe.xml'. Its text
        ' must be an XML declaration followed by the XML stored by Cupom_Do_Dia, unchanged.
        Assert.Equal({"Arquivo: " & Chave & "-procNFe.xml <?xml version=""1.0"" ?><NFe xmlns=""http://www.portalfiscal.inf.br/nfe""><infNFe versao=""4.00"" Id=""NFe" & Chave & """><ide><nNF>80</nNF></ide></infNFe></NFe>"}, Textos.Where(Function(t) t.StartsWith("Arquivo: ")))
    End Sub

    ' The day's CF-e of the branch's SAT till (printer 990): one authorised (6000) with the XML the
    ' SAT gave back kept on the sale, as frm_SATCFe_Transmitir leaves it, and one still pending.
    Private Const Chave_SAT As String = "CFe42261211222333000181590009900010000810000812"

    ''' <summary>
    ''' Seeds the SAT till, printer 990 with X_SAT_CFE 1 and X_NFCE 0, and two of today's sales on
    ''' it. Sale 990005 has status 6000, its text, a key and XML; sale 990006 has those columns
    ''' NULL. The SAT windows and the transmission scenario tell the two sales apart by these
    ''' columns.
    ''' </summary>
    Private Shared Sub Cupons_SAT()
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_IMPRESSORAS (CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, DS_IMPRESSORA, CD_MODELO, NR_SERIE, NR_CAIXA, X_NFCE, X_SAT_CFE) VALUES (990, 1, 1, 'CAIXA SAT', 11, '900001', 2, 0, 1)")
        ' CD_STATUS is 2 for both sales, so any split between them comes from the return columns.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO, DT_CUPOM_FISCAL, CD_STATUS, CD_STATUS_NFE_RETORNO, DS_STATUS_RETORNO_NFE, NR_CHAVE_NFE, VL_TOTAL_CUPOM, IM_XML) VALUES " &
                                   "(990005, 990, 1, 1, 81, CURRENT_DATE, CURRENT_DATE, 2, 6000, 'Emitido com sucesso', '" & Chave_SAT & "', 12, '<CFe><infCFe Id=""" & Chave_SAT & """><ide><nCFe>000081</nCFe></ide></infCFe></CFe>'), " &
                                   "(990006, 990, 1, 1, 82, CURRENT_DATE, CURRENT_DATE, 2, NULL, NULL, NULL, 7, NULL)")
    End Sub

    ''' <summary>
    ''' Undoes Cupons_SAT in reverse order: the sales first, then the printer they were inserted
    ''' against.
    ''' </summary>
    Private Shared Sub Sem_Cupons_SAT()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (990005, 990006)")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = 990")
    End Sub

    ' Fiscal, SAT, Gerenciar: the day's pending receipts (the window's first list), then the
    ' authorised ones.
    Private Shared Sub Listar_SAT(Logon As Form)
        Programa.Principal().Show()
        ' Seeded before the menu click, so the window's first search already finds both sales.
        Cupons_SAT()
        ' Runs when the menu click below opens frm_SATCFe_Gerenciamento.
        ClientesTests.NaJanela("frm_SATCFe_Gerenciamento", Sub(f)
                                                               Dim Grade = CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                                               ' x_Pendentes is checked first and x_Autorizadas
                                                               ' second. No search button is pressed, so the grid
                                                               ' is expected to reload when each radio is checked,
                                                               ' as the differing assertions require.
                                                               For Each Filtro In {"x_Pendentes", "x_Autorizadas"}
                                                                   CType(f.Controls.Find(Filtro, True).Single(), RadioButton).Checked = True
                                                                   ' Joins the receipt numbers of every row with ', '.
                                                                   ' A line such as 'x_Pendentes: 82' therefore means
                                                                   ' exactly one row, receipt 82.
                                                                   Programa.Anotar(Filtro & ": " & String.Join(", ", Grade.Rows.Cast(Of DataGridViewRow).Select(Function(l) CStr(l.Cells("NR_CUPOM_FISCAL").Value))))
                                                               Next
                                                           End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Gerenciar"), ToolStripMenuItem).PerformClick()
        Finally
            ' Removes the sales and the SAT printer even when the window throws.
            Sem_Cupons_SAT()
        End Try
    End Sub

    <Fact>
    Public Sub SAT_ListaOsCuponsDoDiaPorSituacao()
        Dim Textos = Programa.Executar(AddressOf Listar_SAT)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' The pending list holds 82 alone, the sale with no status, and the authorised list holds
        ' 81 alone, the sale with status 6000.
        Assert.Contains("x_Pendentes: 82", Textos)
        Assert.Contains("x_Autorizadas: 81", Textos)
    End Sub

    ' Fiscal, SAT, Gerenciamento de Arquivos: the day searched, every receipt ticked and their XML
    ' written under a folder of the user's.
    Private Shared Sub Exportar_SAT(Logon As Form)
        Programa.Principal().Show()
        ' A temp folder of its own, emptied first so only this run's files get listed.
        Dim Destino = IO.Path.Combine(IO.Path.GetTempPath(), "pdv_sat_xml")
        If IO.Directory.Exists(Destino) Then IO.Directory.Delete(Destino, True)
        ' Seeded after the folder is cleared; the pending sale has no XML to write.
        Cupons_SAT()
        ClientesTests.NaJanela("frm_SATCFe_Gerenciamento_Arquivo_XML", Sub(f)
                                                                           ClientesTests.Digitar(f, "txt_DtInicial", Format(Date.Today, "dd/MM/yyyy"))
                                                                           ClientesTests.Digitar(f, "txt_DtFinal", Format(Date.Today, "dd/MM/yyyy"))
                                                                           ' Searches today, ticks every row, and types the
                                                                           ' folder rather than picking it.
                                                                           ClientesTests.Tecla(f, "Cd_Pesquisar")
                                                                           Clicar(f, "btn_Todos")
                                                                           f.Controls.Find("txt_Diretorio", True).Single().Text = Destino
                                                                           ' The confirmation is answered only for this click,
                                                                           ' as in Exportar_Do_Dia.
                                                                           Programa.Sim.Add("Confirma Geração dos Arquivos?")
                                                                           Clicar(f, "btn_Executar")
                                                                           Programa.Sim.Clear()
                                                                       End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE"), ToolStripMenuItem).PerformClick()
            ' Listed recursively because the expected file sits under SAT/Distribuicao inside the
            ' folder.
            For Each Arquivo In IO.Directory.GetFiles(Destino, "*", IO.SearchOption.AllDirectories)
                ' Substring removes the folder's own path and keeps the leading separator, for
                ' example '/SAT/Distribuicao/<key>.xml'.
                Programa.Anotar("Arquivo: " & Arquivo.Substring(Destino.Length) & " " & IO.File.ReadAllText(Arquivo))
            Next
        Finally
            Sem_Cupons_SAT()
        End Try
    End Sub

    <Fact>
    Public Sub SAT_ArquivoXML_ExportaOsCuponsDoDia()
        Dim Textos = Programa.Executar(AddressOf Exportar_SAT)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains(Textos, Function(t) t.StartsWith("Arquivos Gerados com Sucesso no Diretório: "))
        ' The file's text must equal the XML kept on sale 990005 exactly. Because this is
        ' Contains, other files in the folder do not fail the test.
        Assert.Contains("Arquivo: /SAT/Distribuicao/" & Chave_SAT & ".xml <CFe><infCFe Id=""" & Chave_SAT & """><ide><nCFe>000081</nCFe></ide></infCFe></CFe>", Textos)
    End Sub

    ' Fiscal, SAT, Gerenciar: the day's pending receipts, "Transmitir todas" opens
    ' frm_NFCe_Transmitir, whose button sends each as an NFC-e to the configured address; SEFAZ
    ' authorises it, and the sale keeps the answer.
    Private Shared Sub Transmitir_Pendentes(Logon As Form)
        ' Pending SAT sale 990006 is sent as an NFC-e; the item row gives it something to bill.
        Programa.Principal().Show()
        Cupons_SAT()
        ' One unit at 7, which matches the sale's total of 7. Its description is what the Fact
        ' looks for in the request's xProd.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL) VALUES (990006, 1, 1, 'PRODUTO PADRAO', 'UN', 1, 7, 7)")
        ' A batch reply with status 104 that holds a protNFe with status 100 and a protocol
        ' number.
        Dim Servico = Sefaz("<retEnviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><cStat>104</cStat><xMotivo>Lote processado</xMotivo><protNFe versao=""4.00""><infProt><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo><nProt>142260000000082</nProt></infProt></protNFe></retEnviNFe>")
        ' Records the count the window announces, then presses btn_Transmitir.
        ClientesTests.NaJanela("frm_NFCe_Transmitir", Sub(f)
                                                          Programa.Anotar("Transmitir: " & ClientesTests.Texto(f, "lbl_Info"))
                                                          CType(f.Controls.Find("btn_Transmitir", True).Single(), Button).PerformClick()
                                                      End Sub)
        ' Selecting x_Pendentes lists 990006. btnTransmitirTodas then opens frm_NFCe_Transmitir,
        ' and the handler above runs there.
        ClientesTests.NaJanela("frm_SATCFe_Gerenciamento", Sub(f)
                                                               CType(f.Controls.Find("x_Pendentes", True).Single(), RadioButton).Checked = True
                                                               Clicar(f, "btnTransmitirTodas")
                                                           End Sub)
        Try
            ' Both handlers are queued before this click opens the first window.
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Gerenciar"), ToolStripMenuItem).PerformClick()
            ' The Fact expects the sale's code 990006 as idLote in this body, along with a
            ' Signature element.
            Programa.Anotar("Pedido: " & Pedido)
            ' Only the key's length is recorded, since the key is built during transmission and
            ' its digits are not fixed here.
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_STATUS_NFE_RETORNO, DS_STATUS_RETORNO_NFE, NR_TIPO_NFE, LENGTH(NR_CHAVE_NFE) AS NR_CHAVE FROM DBO.TBL_PDV WHERE CD_PDV = 990006")
        Finally
            Servico.Stop()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_FILIAL IS NOT NULL")
            ' The item is removed before Sem_Cupons_SAT deletes the sale it belongs to.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = 990006")
            Sem_Cupons_SAT()
        End Try
    End Sub

    <Fact>
    Public Sub TransmitirPendentes_EnviaANFCeEGravaAAutorizacao()
        Dim Textos = Programa.Executar(AddressOf Transmitir_Pendentes)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Transmitir: 1 NFC-e a Transmitir.", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Pedido: ") AndAlso t.Contains("<idLote>990006</idLote>") AndAlso t.Contains("<xProd>PRODUTO PADRAO</xProd>") AndAlso t.Contains("<Signature"))
        Assert.Contains("1 de 1 NFC-e Autorizadas.", Textos)
        ' After the reply, the sale holds status 100 with its text, NR_TIPO_NFE 1 and a
        ' 44-character key.
        Assert.Contains("Gravado: CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_RETORNO_NFE Autorizado o uso da NF-e, NR_TIPO_NFE 1,00, NR_CHAVE 44,00", Textos)
    End Sub

    ' A sale of the seed's NFC-e till, which issues in contingency (no SEFAZ reachable here): the
    ' NFC-e takes the next number of the till's series and, the certificate present, its key
    ' (emission type 9) and signed XML as it is issued. Later, SEFAZ reachable, Fiscal, NFC-e,
    ' Gerenciar lists the day's receipt of that number and "Transmitir Todas" sends it through
    ' frm_NFCe_Transmitir as it was signed; SEFAZ authorises it under the same key. A sale with no
    ' CPF names no buyer. The protocol is kept, and the XML exported then is the NFe with it.
    Private Shared Sub Contingencia(Logon As Form)
        ' The main window typed as frm_Principal, which the VendaCompletaTests helpers take.
        Dim Principal = CType(Programa.Principal(), prj_PDV.frm_Principal)
        Principal.Show()
        ' Reads a barcode into the sale as a scanner would.
        VendaCompletaTests.Ler(Principal, "7891234567895")
        ' st_PDV shows the sale's code. Val takes the leading number, so text '123 x' gives 123,
        ' and text starting with a non-digit gives 0.
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        ' The listener and its web-service row are created only after the sale, so SEFAZ is
        ' unreachable at the moment the NFC-e is issued.
        Dim Servico As Net.HttpListener = Nothing
        Try
            ' F5 followed by Pagar, which pays 10,00 with the payment entry whose text starts '1 -
            ' '; the NFC-e is issued as the sale closes.
            VendaCompletaTests.Pressionar(Principal, Keys.F5)
            VendaCompletaTests.Pagar(Principal, "1 - ", "10,00")
            ' Each alias checks the issued sale. X_SERIE compares the receipt number with series
            ' 2's last number, TAMANHO is the key length, and TP_EMIS is the key's 35th character.
            ' X_NUMERO compares characters 26 to 34, read as an integer, with the receipt number.
            ' The three POSITION tests look in IM_XML for tpEmis 9, a Signature element and no
            ' dest element.
            VendaTests.AnotarLinhas("Emitida: ", "SELECT NR_CUPOM_FISCAL = (SELECT NR_ULTIMA_NOTA FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = 2) AS X_SERIE, NR_TIPO_NFE, X_CUPOM_CONTINGENCIA, " &
                                    "LENGTH(NR_CHAVE_NFE) AS TAMANHO, SUBSTRING(NR_CHAVE_NFE, 35, 1) AS TP_EMIS, CAST(SUBSTRING(NR_CHAVE_NFE, 26, 9) AS integer) = NR_CUPOM_FISCAL AS X_NUMERO, " &
                                    "POSITION('<tpEmis>9</tpEmis>' IN IM_XML) > 0 AS X_XML, POSITION('<Signature' IN IM_XML) > 0 AS X_ASSINADA, POSITION('<dest>' IN IM_XML) = 0 AS X_ANONIMA FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
            ' The receipt number and key are read back to narrow the search and to compare with
            ' the request and the later rows.
            Dim Emitida = VendaTests.Banco().Execute("SELECT NR_CUPOM_FISCAL, NR_CHAVE_NFE FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
            Dim Numero As String = CStr(Emitida.Fields("NR_CUPOM_FISCAL").Value), Chave_Emitida As String = CStr(Emitida.Fields("NR_CHAVE_NFE").Value)
            ' An authorisation reply carrying verAplic, dhRecbto, nProt and digVal, which the
            ' protocol query later expects on the sale and in the DANFE source.
            Servico = Sefaz("<retEnviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><cStat>104</cStat><xMotivo>Lote processado</xMotivo><protNFe versao=""4.00""><infProt><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo><verAplic>SP_NFCE_PL_009</verAplic><dhRecbto>2026-12-15T10:20:30-03:00</dhRecbto><nProt>142260000000090</nProt><digVal>q1w2e3=</digVal></infProt></protNFe></retEnviNFe>")
            ClientesTests.NaJanela("frm_NFCe_Transmitir", Sub(f)
                                                              Programa.Anotar("Transmitir: " & ClientesTests.Texto(f, "lbl_Info"))
                                                              CType(f.Controls.Find("btn_Transmitir", True).Single(), Button).PerformClick()
                                                          End Sub)
            ' Today as both dates and the issued number as both document bounds narrow the search
            ' to this receipt.
            ClientesTests.NaJanela("frm_NFCe_Gerenciamento", Sub(f)
                                                                 For Each Campo In {"txt_DtInicial", "txt_DtFinal"}
                                                                     ' Set directly through Text rather than with the
                                                                     ' typing helper.
                                                                     f.Controls.Find(Campo, True).Single().Text = Format(Date.Today, "dd/MM/yyyy")
                                                                 Next
                                                                 For Each Campo In {"txt_NrDocumento_Inicial", "txt_NrDocumento_Final"}
                                                                     f.Controls.Find(Campo, True).Single().Text = Numero
                                                                 Next
                                                                 CType(f.Controls.Find("btn_Pesquisar", True).Single(), Button).PerformClick()
                                                                 ' Transmits every listed receipt. This opens
                                                                 ' frm_NFCe_Transmitir, whose handler presses
                                                                 ' btn_Transmitir.
                                                                 CType(f.Controls.Find("btnTransmitirTodas", True).Single(), Button).PerformClick()
                                                             End Sub)
            ' Both handlers are registered before this click opens the management window.
            CType(VendaTests.Membro(Principal, "mnu_Fiscal_NFCe_Gerenciar"), ToolStripMenuItem).PerformClick()
            ' Three booleans joined by spaces: whether the request's infNFe Id equals the key
            ' issued at the sale, whether tpEmis is still 9, and whether a Signature is present.
            ' Together they show the XML was sent as signed and not rebuilt.
            Programa.Anotar("Pedido: " & Pedido.Contains("<infNFe versao=""4.00"" Id=""NFe" & Chave_Emitida & """>") & " " & Pedido.Contains("<tpEmis>9</tpEmis>") & " " & Pedido.Contains("<Signature"))
            ' X_CHAVE confirms that the sale keeps the same key after authorisation.
            VendaTests.AnotarLinhas("Autorizada: ", "SELECT CD_STATUS_NFE_RETORNO, DS_STATUS_RETORNO_NFE, NR_TIPO_NFE, NR_CHAVE_NFE = '" & Chave_Emitida & "' AS X_CHAVE FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom))
            ' SEFAZ's protocol kept on the sale, listed by the management's search and printed on the DANFE.
            VendaTests.AnotarLinhas("Protocolo: ", "SELECT N.NR_PROTOCOLO_NFE, to_char(N.DT_PROTOCOLO_NFE, 'DD/MM/YYYY HH24:MI:SS') AS DT_PROTOCOLO_NFE, N.DS_VERSAO_NFE, N.DS_DIGEST_VALUE_NFE, D.NR_PROTOCOLO_NFE AS DANFE FROM DBO.SEL_PDV_PESQUISA_NFCE N " &
                                    "JOIN DBO.SRE_NFCE_DANFE D ON D.CD_PDV = N.CD_PDV WHERE N.CD_PDV = " & Val(Cupom))
            ' Its XML exported from Gerenciamento de Arquivos: the NFe with its protocol, which parses.
            For Each Arquivo In Exportar_Do_Dia()
                Dim Documento As New Xml.XmlDocument
                Documento.Load(Arquivo)
                ' Writes the root name, the first nProt's text (empty through ?. when there is
                ' none) and the number of Signature elements. The Fact expects nfeProc, the
                ' protocol and one signature.
                Programa.Anotar("Exportada: " & Documento.DocumentElement.Name & " " & Documento.GetElementsByTagName("nProt").Item(0)?.InnerText & " " & Documento.GetElementsByTagName("Signature").Count)
            Next
        Finally
            ' ?. because the listener is still Nothing if the sale itself failed.
            Servico?.Stop()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE WHERE CD_FILIAL IS NOT NULL")
            ' Must run before the TBL_PDV row is deleted, because its subquery reads the key from
            ' that row.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ARMAZENAMENTO_ARQUIVOS WHERE NR_CHAVE_ACESSO IN (SELECT NR_CHAVE_NFE FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(Cupom) & ")")
            ' Payment and item rows go first and TBL_PDV last.
            For Each Tabela In {"TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Val(Cupom))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Contingencia_EmitidaNaVendaETransmitidaDoGerenciamento()
        Dim Textos = Programa.Executar(AddressOf Contingencia)
        ' Exceptions whose text mentions ToolStripDropDown.OnHandleCreated are tolerated. On
        ' failure, the message joins every returned line with line feeds so the whole run can be
        ' read.
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        ' All checks of the Emitida query must hold, with NR_TIPO_NFE 9 and a 44-character key.
        Assert.Contains("Emitida: X_SERIE True, NR_TIPO_NFE 9,00, X_CUPOM_CONTINGENCIA True, TAMANHO 44,00, TP_EMIS 9, X_NUMERO True, X_XML True, X_ASSINADA True, X_ANONIMA True", Textos)
        Assert.Contains("Transmitir: 1 NFC-e a Transmitir.", Textos)
        Assert.Contains("1 de 1 NFC-e Autorizadas.", Textos)
        Assert.Contains("Pedido: True True True", Textos)
        Assert.Contains("Autorizada: CD_STATUS_NFE_RETORNO 100,00, DS_STATUS_RETORNO_NFE Autorizado o uso da NF-e, NR_TIPO_NFE 9,00, X_CHAVE True", Textos)
        ' The reply's protocol values as read back through the search view and the DANFE source,
        ' with the time formatted as DD/MM/YYYY HH24:MI:SS.
        Assert.Contains("Protocolo: NR_PROTOCOLO_NFE 142260000000090, DT_PROTOCOLO_NFE 15/12/2026 10:20:30, DS_VERSAO_NFE SP_NFCE_PL_009, DS_DIGEST_VALUE_NFE q1w2e3=, DANFE 142260000000090", Textos)
        ' Exactly one exported file, which is now an nfeProc carrying the protocol and a single
        ' signature.
        Assert.Equal({"Exportada: nfeProc 142260000000090 1"}, Textos.Where(Function(t) t.StartsWith("Exportada: ")))
    End Sub

    ' The action run on a SAT till (config_pdv.xml's model 11; the action sets the till's printer 1
    ' so with Caixa_SAT), whose start loads the branch's SAT device.
    Private Shared Function No_Caixa_SAT(Acao As Programa.AcaoLogon) As List(Of String)
        ' config_pdv.xml sits beside the test assembly. CodeBase is a file URI, so it goes through
        ' Uri.LocalPath.
        Dim Config = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(NFCeGerenciamentoTests).Assembly.CodeBase).LocalPath), "config_pdv.xml")
        ' The text restored afterwards comes from the db copy five folders up, not from the file
        ' being replaced.
        Dim Original = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Config), "../../../../../db/config_pdv.xml"))
        ' Writes only till model 11, and the scenario runs with this file in place.
        IO.File.WriteAllText(Config, "<config><pdv><modelo>11</modelo></pdv></config>")
        Try
            Return Programa.Executar(Acao)
        Finally
            ' Put back even when the scenario throws, so later tests see the db copy.
            IO.File.WriteAllText(Config, Original)
        End Try
    End Function

    ''' <summary>
    ''' Sets printer 1's model, with X_NFCE 1 only for model 9. Caixa_SAT(11) gives model 11 with
    ''' X_NFCE 0. The SAT scenarios call Caixa_SAT(9) in their Finally to return printer 1 to model
    ''' 9.
    ''' </summary>
    Private Shared Sub Caixa_SAT(Modelo As Integer)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_PDV_IMPRESSORAS SET CD_MODELO = " & Modelo & ", X_NFCE = " & If(Modelo = 9, 1, 0) & " WHERE CD_IMPRESSORA = 1")
    End Sub

    ' The seed's SAT of the branch (the SEFAZ emulator) back as the sale uses it.
    Private Shared Sub Restaurar_SAT()
        ' Values that later tests read at their start: Cadastrar_SAT and Trocar_Codigo expect
        ' activation code 12345678 to be shown.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_EQUIPAMENTO = 0, CD_ATIVACAO = '12345678', CD_UF_IBGE = 35, NR_SUBCOMANDO = NULL WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
    End Sub

    ' A user's password for the windows behind frm_Autoriza_Credito.
    Private Shared Sub Autorizar()
        ' Each scenario calls this before the menu click that raises the password prompt, so the
        ' handler is waiting when the prompt opens.
        ClientesTests.NaJanela("frm_Autoriza_Credito", Sub(f)
                                                           f.Controls.Find("txt_Usuario", True).Single().Text = "ADMIN"
                                                           f.Controls.Find("txt_Senha", True).Single().Text = "admin"
                                                           CType(f.Controls.Find("cmd_Confirmar", True).Single(), Button).PerformClick()
                                                       End Sub)
    End Sub

    ' Fiscal, SAT, Cadastro (behind a password): the branch's SAT shown, edited (the device, the
    ' certificate type, the state and a new activation code chosen), saved and activated with it.
    ' The window keeps the state as its position in the list; the branch's row starts with none.
    Private Shared Sub Cadastrar_SAT(Logon As Form)
        Programa.Principal().Show()
        ' CD_UF_IBGE 0 makes the window start with no state chosen, so choosing one must work from
        ' an empty combo.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_UF_IBGE = 0 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        ' The credentials handler is queued ahead of the frm_Cadastro_SATCFe handler.
        Autorizar()
        ClientesTests.NaJanela("frm_Cadastro_SATCFe", Sub(f)
                                                          ' Before editing: lbl_Cod and the activation code as
                                                          ' loaded, expected to be '1, 12345678'.
                                                          Programa.Anotar("SAT: " & ClientesTests.Texto(f, "lbl_Cod") & ", " & ClientesTests.Texto(f, "txt_Codigo_Ativacao"))
                                                          ' Cd_Editar unlocks the fields before any change is
                                                          ' made.
                                                          ClientesTests.Tecla(f, "Cd_Editar")
                                                          ' Index 1 in both combos; the saved row then shows
                                                          ' CD_EQUIPAMENTO 1 and NR_SUBCOMANDO 1.
                                                          CType(f.Controls.Find("cmb_Equipamentos", True).Single(), ComboBox).SelectedIndex = 1
                                                          CType(f.Controls.Find("cmb_Nr_SubComando", True).Single(), ComboBox).SelectedIndex = 1
                                                          Dim Estado = CType(f.Controls.Find("cmb_Cd_UF_IBGE", True).Single(), ComboBox)
                                                          ' Chosen by exact caption. FindStringExact returns
                                                          ' -1 when the caption is missing, which leaves no
                                                          ' state selected.
                                                          Estado.SelectedIndex = Estado.FindStringExact("SÃO PAULO")
                                                          ClientesTests.Digitar(f, "txt_Codigo_Ativacao", "87654321")
                                                          ClientesTests.Tecla(f, "Cd_Salvar")
                                                          ' Read after saving to confirm that the window kept
                                                          ' the new code and the chosen state.
                                                          Programa.Anotar("Salvo: " & ClientesTests.Texto(f, "txt_Codigo_Ativacao") & ", " & Estado.Text)
                                                      End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Cadastro"), ToolStripMenuItem).PerformClick()
            ' Written from the whole table; X_ATIVADO True shows that activation ran with the new
            ' code.
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_EQUIPAMENTO, CD_ATIVACAO, NR_SUBCOMANDO, X_ATIVADO FROM DBO.TBL_SAT_ATIVACAO")
            ' The activation answer logged under AtivarEquipamentoSAT; the Finally deletes it.
            VendaTests.AnotarLinhas("Log: ", "SELECT DS_METODO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.TBL_SAT_LOGS_RETORNO WHERE DS_METODO = 'AtivarEquipamentoSAT'")
        Finally
            Restaurar_SAT()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_LOGS_RETORNO WHERE DS_METODO = 'AtivarEquipamentoSAT'")
        End Try
    End Sub

    <Fact>
    Public Sub CadastroSAT_GravaEAtivaOEquipamento()
        Dim Textos = Programa.Executar(AddressOf Cadastrar_SAT)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        Assert.Contains("SAT: 1, 12345678", Textos)
        ' The return 04000 and its message must appear together in one output line.
        Assert.Contains(Textos, Function(t) t.Contains("Retorno: 04000") AndAlso t.Contains("Mensagem: Ativado corretamente"))
        Assert.Contains("Salvo: 87654321, SÃO PAULO", Textos)
        Assert.Contains("Gravado: CD_EQUIPAMENTO 1,00, CD_ATIVACAO 87654321, NR_SUBCOMANDO 1,00, X_ATIVADO True", Textos)
        Assert.Contains("Log: DS_METODO AtivarEquipamentoSAT, CD_MENSAGEM 04000, DS_MENSAGEM Ativado corretamente", Textos)
    End Sub

    ' The same window: a new activation code typed into its box and saved at once with the key,
    ' the box never left.
    Private Shared Sub Cadastrar_SAT_Direto(Logon As Form)
        Programa.Principal().Show()
        ' Device, sub-command and state are set beforehand, so only the code changes in the
        ' window.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_EQUIPAMENTO = 1, NR_SUBCOMANDO = 1, CD_UF_IBGE = 25 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Autorizar()
        ClientesTests.NaJanela("frm_Cadastro_SATCFe", Sub(f)
                                                          ClientesTests.Tecla(f, "Cd_Editar")
                                                          Dim Codigo = f.Controls.Find("txt_Codigo_Ativacao", True).Single()
                                                          ' Focus stays in the box while its text changes and
                                                          ' Cd_Salvar is pressed, so the value must be picked
                                                          ' up without the box ever being left.
                                                          Codigo.Focus()
                                                          Codigo.Text = "87654321"
                                                          ClientesTests.Tecla(f, "Cd_Salvar")
                                                      End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Cadastro"), ToolStripMenuItem).PerformClick()
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_ATIVACAO FROM DBO.TBL_SAT_ATIVACAO")
        Finally
            Restaurar_SAT()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_LOGS_RETORNO WHERE DS_METODO = 'AtivarEquipamentoSAT'")
        End Try
    End Sub

    <Fact>
    Public Sub CadastroSAT_CodigoDigitadoESalvoDeUmaVezEGravado()
        Dim Textos = Programa.Executar(AddressOf Cadastrar_SAT_Direto)
        Assert.Contains("Gravado: CD_ATIVACAO 87654321", Textos)
    End Sub

    ' Fiscal, SAT, Troca do Código de Ativação (behind a password): the current code shown, a new
    ' one typed with its reason, saved and handed to the SAT. The branch's SAT as the Cadastro
    ' window saves it (a device, a certificate type, a state).
    Private Shared Sub Trocar_Codigo(Logon As Form)
        ' Makes printer 1 a SAT till. The Fact runs this scenario under No_Caixa_SAT, so
        ' config_pdv.xml also names model 11.
        Caixa_SAT(11)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_EQUIPAMENTO = 1, NR_SUBCOMANDO = 1, CD_UF_IBGE = 25 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Programa.Principal().Show()
        Autorizar()
        ClientesTests.NaJanela("frm_SATCFe_TrocaCodigoAtivacao", Sub(f)
                                                                     ' The current code, read before editing.
                                                                     Programa.Anotar("Atual: " & ClientesTests.Texto(f, "txt_Codigo_Ativacao"))
                                                                     ClientesTests.Tecla(f, "Cd_Editar")
                                                                     ClientesTests.Digitar(f, "txt_Codigo_Ativacao_novo", "11223344")
                                                                     ' Index 1 is recorded as CD_MOTIVO 1 in the history
                                                                     ' row.
                                                                     CType(f.Controls.Find("cmb_opcaoAtivacao", True).Single(), ComboBox).SelectedIndex = 1
                                                                     ClientesTests.Tecla(f, "Cd_Salvar")
                                                                 End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_SAT_TrocaCodigoAtivacao"), ToolStripMenuItem).PerformClick()
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_ATIVACAO FROM DBO.TBL_SAT_ATIVACAO")
            ' The history row holding the old and new codes and the reason.
            VendaTests.AnotarLinhas("Troca: ", "SELECT CD_ATIVACAO_VELHO, CD_ATIVACAO_NOVO, CD_MOTIVO FROM DBO.TBL_SAT_CODIGO_ATIVACAO_HISTORICO")
        Finally
            Restaurar_SAT()
            ' Returns printer 1 to model 9 after the activation row has been restored.
            Caixa_SAT(9)
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_CODIGO_ATIVACAO_HISTORICO")
        End Try
    End Sub

    <Fact>
    Public Sub TrocaCodigoAtivacao_GravaEEnviaAoSAT()
        Dim Textos = No_Caixa_SAT(AddressOf Trocar_Codigo)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        Assert.Contains("Atual: 12345678", Textos)
        Assert.Contains(Textos, Function(t) t.Contains("Retorno: 18000") AndAlso t.Contains("Mensagem: Código de ativação alterado com sucesso"))
        Assert.Contains("Gravado: CD_ATIVACAO 11223344", Textos)
        Assert.Contains("Troca: CD_ATIVACAO_VELHO 12345678, CD_ATIVACAO_NOVO 11223344, CD_MOTIVO 1,00", Textos)
    End Sub

    ' Fiscal, SAT, Consulta LOG: the day's answers of the branch's SAT listed (yesterday's left out;
    ' the other windows' answers of the day are listed too).
    Private Shared Sub Consultar_Log(Logon As Form)
        ' Today to today, so yesterday's row must not appear.
        Consultar_Log_Desde(Date.Today)
    End Sub

    ' The same from yesterday to today: today's answers listed, the final day whole.
    Private Shared Sub Consultar_Log_Desde_Ontem(Logon As Form)
        ' From yesterday to today.
        Consultar_Log_Desde(Date.Today.AddDays(-1))
    End Sub

    ''' <summary>
    ''' Inserts one log answer stamped now and one stamped a day earlier. It then searches from
    ''' Inicio to today and writes each listed row's code and message.
    ''' </summary>
    Private Shared Sub Consultar_Log_Desde(Inicio As Date)
        Programa.Principal().Show()
        ' Distinct session numbers mark the two rows, so the Finally deletes only these.
        ' LOCALTIMESTAMP - interval '1 day' places the second row on the previous day at the same
        ' time.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_SAT_LOGS_RETORNO (CD_EMPRESA, CD_FILIAL, CD_USUARIO, CD_SESSAO, DS_METODO, CD_MENSAGEM, DS_MENSAGEM, DT_CADASTRO) VALUES " &
                                   "(1, 1, 1, 123456, 'ConsultarSAT', '08000', 'SAT em operação', LOCALTIMESTAMP), (1, 1, 1, 654321, 'ConsultarSAT', '08000', 'SAT de ontem', LOCALTIMESTAMP - interval '1 day')")
        ClientesTests.NaJanela("frm_SATCFe_Consulta_LOG", Sub(f)
                                                              ' Both dates are typed as dd/MM/yyyy.
                                                              ClientesTests.Digitar(f, "txt_DtInicial", Format(Inicio, "dd/MM/yyyy"))
                                                              ClientesTests.Digitar(f, "txt_DtFinal", Format(Date.Today, "dd/MM/yyyy"))
                                                              ClientesTests.Tecla(f, "Cd_Pesquisar")
                                                              For Each Linha As DataGridViewRow In CType(f.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView).Rows
                                                                  Programa.Anotar("Log: " & CStr(Linha.Cells("CD_MENSAGEM").Value) & " " & CStr(Linha.Cells("DS_MENSAGEM").Value))
                                                              Next
                                                          End Sub)
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SAT_ConsultaLOG"), ToolStripMenuItem).PerformClick()
        Finally
            ' Removes the two seeded answers by their session numbers.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_LOGS_RETORNO WHERE CD_SESSAO IN (123456, 654321)")
        End Try
    End Sub

    <Fact>
    Public Sub ConsultaLogSAT_ListaAsRespostasDoDia()
        Dim Textos = Programa.Executar(AddressOf Consultar_Log)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Log: 08000 SAT em operação", Textos)
        ' Checks the start date: the previous day's row is left out.
        Assert.DoesNotContain("Log: 08000 SAT de ontem", Textos)
    End Sub

    <Fact>
    Public Sub ConsultaLogSAT_DeOntemAHoje_ListaAsRespostasDeHoje()
        Dim Textos = Programa.Executar(AddressOf Consultar_Log_Desde_Ontem)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Today's row carries the current time, not midnight, so an end date compared as midnight
        ' would drop it.
        Assert.Contains("Log: 08000 SAT em operação", Textos)
    End Sub

    ' Fiscal, SAT, Cadastro, Associar Assinatura (on a SAT till, behind a password): the branch's
    ' AC signature shown, a new one typed, saved and associated in the SAT.
    Private Shared Sub Associar_Assinatura(Logon As Form)
        ' Same setup as Trocar_Codigo: a SAT till and a complete activation row.
        Caixa_SAT(11)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_EQUIPAMENTO = 1, NR_SUBCOMANDO = 1, CD_UF_IBGE = 25 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Programa.Principal().Show()
        Autorizar()
        ' Registered before the frm_Cadastro_SATCFe handler, because that window's menu entry is
        ' what opens this one.
        ClientesTests.NaJanela("frm_AssociacaoACSAT", Sub(f)
                                                          ' The activation code and the current signature as
                                                          ' loaded. The Fact expects 12345678 and the
                                                          ' signature text that the Finally restores.
                                                          Programa.Anotar("Assinatura: " & ClientesTests.Texto(f, "txt_Codigo_Ativacao_Certificado") & ", " & ClientesTests.Texto(f, "txt_Assinatura"))
                                                          ClientesTests.Tecla(f, "Cd_Editar")
                                                          ClientesTests.Digitar(f, "txt_Assinatura", "ASSINATURA AC DO CONTRIBUINTE 0001")
                                                          ClientesTests.Tecla(f, "Cd_Salvar")
                                                      End Sub)
        ' ClientesTests.Menu triggers the Cadastro window's mnu_Associar_Assinatura_SAT entry.
        ClientesTests.NaJanela("frm_Cadastro_SATCFe", Sub(f) ClientesTests.Menu(f, "mnu_Associar_Assinatura_SAT"))
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Cadastro"), ToolStripMenuItem).PerformClick()
            VendaTests.AnotarLinhas("Gravado: ", "SELECT DS_ASSINATURA FROM DBO.TBL_SAT_ASSINATURA")
        Finally
            ' Puts back the signature text that the Fact expects at the start of the next run.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ASSINATURA SET DS_ASSINATURA = 'SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT'")
            Restaurar_SAT()
            Caixa_SAT(9)
        End Try
    End Sub

    <Fact>
    Public Sub AssociacaoAssinaturaSAT_GravaEAssociaNoSAT()
        Dim Textos = No_Caixa_SAT(AddressOf Associar_Assinatura)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        Assert.Contains("Assinatura: 12345678, SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT", Textos)
        Assert.Contains(Textos, Function(t) t.Contains("Retorno: 13000") AndAlso t.Contains("Mensagem: Assinatura do AC registrada"))
        Assert.Contains("Gravado: DS_ASSINATURA ASSINATURA AC DO CONTRIBUINTE 0001", Textos)
    End Sub

    ' Fiscal, SAT, Cadastro, Enviar Certificado (on a SAT till, behind a password): a new
    ' certificate of the branch read from its .pem file (chosen in the file window), saved and sent
    ' to the SAT.
    Private Shared Sub Enviar_Certificado(Logon As Form)
        Caixa_SAT(11)
        VendaTests.Banco().Execute("UPDATE DBO.TBL_SAT_ATIVACAO SET CD_EQUIPAMENTO = 1, NR_SUBCOMANDO = 1, CD_UF_IBGE = 25 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        ' The certificate file in the temp folder, for the dialog to open.
        Dim Arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "pdv_sat_certificado.pem")
        IO.File.WriteAllText(Arquivo, "-----BEGIN CERTIFICATE-----MIIBCERTIFICADOSAT-----END CERTIFICATE-----")
        Programa.Principal().Show()
        Autorizar()
        ' The file window (Mono's dialog form): the file's path typed as its name and opened.
        Dim Relogio As New Timer With {.Interval = 200}
        ' A modal file dialog blocks the handler until it closes. This WinForms Timer, whose Tick
        ' the dialog's message loop still delivers, looks for the dialog by its title every 200
        ' ms.
        AddHandler Relogio.Tick, Sub()
                                     Dim Janela = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.Visible AndAlso j.Text = "Selecione o Documento")
                                     If Janela Is Nothing Then Return
                                     ' Stopped as soon as the dialog is found, so the path is
                                     ' entered only once.
                                     Relogio.Stop()
                                     ' The editable combo (DropDown style) holds the file name,
                                     ' and the full path is typed there.
                                     Janela.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Arquivo
                                     ' Accepts an English or Portuguese caption, with the mnemonic
                                     ' '&' removed.
                                     Janela.Controls.OfType(Of Button).First(Function(c) c.Text.Replace("&", "") = "Open" OrElse c.Text.Replace("&", "") = "Abrir").PerformClick()
                                 End Sub
        ' Started before the menu click, so it is already polling when btn_Adicionar_Certificado
        ' opens the dialog.
        Relogio.Start()
        ClientesTests.NaJanela("frm_Cadastro_Certificado_SATCFe", Sub(f)
                                                                      ' The window as loaded, with no certificate: the
                                                                      ' Fact expects '0, '.
                                                                      Programa.Anotar("Certificado: " & ClientesTests.Texto(f, "lbl_Cod") & ", " & ClientesTests.Texto(f, "txt_Codigo_Ativacao_Certificado"))
                                                                      ClientesTests.Tecla(f, "Cd_Editar")
                                                                      ClientesTests.Digitar(f, "txt_Codigo_Ativacao_Certificado", "12345678")
                                                                      ' Adicionar opens the file dialog that the timer
                                                                      ' answers; Enviar then sends the certificate read
                                                                      ' from the file.
                                                                      CType(f.Controls.Find("btn_Adicionar_Certificado", True).Single(), Button).PerformClick()
                                                                      CType(f.Controls.Find("btn_Enviar_Certificado", True).Single(), Button).PerformClick()
                                                                  End Sub)
        ClientesTests.NaJanela("frm_Cadastro_SATCFe", Sub(f) ClientesTests.Menu(f, "mnu_Enviar_Certificado_SAT"))
        Try
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Fiscal_SATCFe_Cadastro"), ToolStripMenuItem).PerformClick()
            ' The whole PEM text from the file is stored as DS_CERTIFICADO.
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_ATIVACAO, DS_CERTIFICADO FROM DBO.TBL_SAT_CERTIFICADOS")
        Finally
            ' Disposed even if the dialog never appeared and the timer is still running.
            Relogio.Dispose()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_SAT_CERTIFICADOS")
            Restaurar_SAT()
            Caixa_SAT(9)
        End Try
    End Sub

    <Fact>
    Public Sub CertificadoSAT_GravaEEnviaAoSAT()
        Dim Textos = No_Caixa_SAT(AddressOf Enviar_Certificado)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ") OrElse t.Contains("não salvo"))
        Assert.Contains("Certificado: 0, ", Textos)
        Assert.Contains(Textos, Function(t) t.Contains("Retorno: 05000") AndAlso t.Contains("Mensagem: Certificado transmitido com sucesso"))
        Assert.Contains("Gravado: CD_ATIVACAO 12345678, DS_CERTIFICADO -----BEGIN CERTIFICATE-----MIIBCERTIFICADOSAT-----END CERTIFICATE-----", Textos)
    End Sub

    ' A code typed into a field of the notes' windows and Enter pressed on it, as the user does.
    Private Shared Sub Informar(Janela As Form, Nome As String, Texto As String)
        ' Single throws unless exactly one control has this name.
        Dim Caixa = Janela.Controls.Find(Nome, True).Single()
        Caixa.Focus()
        Caixa.Text = Texto
        ' Enter is sent as a KeyEventArgs through VendaTests.Tecla, so the field's key handling
        ' runs as it does for the user.
        VendaTests.Tecla(Caixa, New KeyEventArgs(Keys.Enter))
        ' Processes pending window messages, so whatever the Enter started is done before the next
        ' field.
        Application.DoEvents()
    End Sub

    ' Cadastros, Emissão de NF-e: a note for the seed's customer 20 (of SP, not an ICMS contributor;
    ' the branch's state is the main window's, SC) whose item is a product with no ICMS rate of its
    ' own, of a nature that taxes ICMS: the item takes the customer's state's internal rate (18 %).
    Private Shared Sub Aliquota_Estado(Logon As Form)
        ' SP's rates: 18 internal and 12 interstate; the item should take 18.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_ENDERECO_ESTADOS SET AL_ICMS_DENTRO = 18, AL_ICMS_FORA = 12 WHERE DS_UF = 'SP'")
        ' Delete then insert leaves exactly one stock row, with 100 units of material 1.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100)")
        ' The highest note number before the run, or 0 for an empty table; the Finally deletes
        ' every note above it.
        Dim Ultima = VendaTests.Banco().Execute("SELECT COALESCE(MAX(CD_LANCAMENTO), 0) FROM DBO.TBL_NOTAS_FATURAMENTO").Fields(0).Value
        Programa.Principal().Show()
        ' Registered ahead of the note window's handler, because btn_Detalhamento_Itens opens this
        ' window.
        ClientesTests.NaJanela("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                                  ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                  ' Product 1 is entered with Enter so its data loads
                                                                  ' before txt_CME is typed.
                                                                  Informar(Itens, "txt_Produto", "1")
                                                                  ClientesTests.Digitar(Itens, "txt_CME", "20")
                                                                  ' The rate, read right after the entries and
                                                                  ' expected to be '18,00'.
                                                                  Programa.Anotar("Alíquota: " & ClientesTests.Texto(Itens, "txt_Aliquota_ICMS"))
                                                              End Sub)
        ClientesTests.NaJanela("frm_Notas_Faturamento", Sub(Nota)
                                                            ClientesTests.Tecla(Nota, "Cd_Novo")
                                                            ' Each entry is 'field|value' split on the pipe; for
                                                            ' example, 'txt_Cliente|20' enters 20 in txt_Cliente
                                                            ' with Enter.
                                                            For Each Campo In {"txt_Cliente|20", "txt_Carteira|1", "txt_FrPagto|1", "txt_Tipo_NFe|1", "txt_Frete|9", "txt_SerieNF|1"}
                                                                Informar(Nota, Campo.Split("|"c)(0), Campo.Split("|"c)(1))
                                                            Next
                                                            ' The note is saved before its items window is
                                                            ' opened.
                                                            ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                            Clicar(Nota, "btn_Detalhamento_Itens")
                                                            Fechar_Nota(Nota)
                                                        End Sub)
        Try
            ' The menu entry is cast only to ToolStripItem.
            CType(VendaTests.Membro(Programa.Principal(), "mnu_Cadastros_NFe"), ToolStripItem).PerformClick()
        Finally
            ' Rates set back to NULL for SP.
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ENDERECO_ESTADOS SET AL_ICMS_DENTRO = NULL, AL_ICMS_FORA = NULL WHERE DS_UF = 'SP'")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
            ' Deletes every note created during the run, using the number read before it.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO > " & Ultima)
        End Try
    End Sub

    ' The note's window closed as the user closes it; one its checks keep open is dropped.
    Private Shared Sub Fechar_Nota(Janela As Form)
        ' Closes the window as the user would; one of its checks may cancel the close.
        ClientesTests.Fechar(Janela)
        ' Disposed when still visible, so the open note does not hold up the rest of the run.
        If Not Janela.IsDisposed AndAlso Janela.Visible Then Janela.Dispose()
    End Sub

    <Fact>
    Public Sub ItemDaNota_SemAliquotaPropria_TomaADoEstado()
        Dim Textos = Programa.Executar(AddressOf Aliquota_Estado)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' 18 comes from AL_ICMS_DENTRO, not from the 12 of AL_ICMS_FORA.
        Assert.Contains("Alíquota: 18,00", Textos)
    End Sub

End Class
