' Drives the point-of-sale program's customer window, and the windows it opens, through reflection
' on the program's assembly, then checks what was written by querying the database directly. Each
' scenario runs inside Programa.Executar, which returns the notes taken with Programa.Anotar, and
' each fact asserts on those notes after filtering them by prefix. Helpers reach default form
' instances, raise keys and validation, click menu items, and answer modal windows and message
' boxes from timers, because ShowDialog blocks the calling code until the window closes. Local
' HTTP and SMTP listeners answer the outside services, and the scenarios then delete or restore
' the rows and settings they changed.
Imports System.ComponentModel
Imports System.Reflection
Imports Xunit

''' <summary>
''' The customer window (frm_Clientes) as the seed's ADMIN opens it from the main window, behind
''' the licence check (Programa): its rights (Get_Permissao_Usuario), a new customer saved with the
''' window's own keys, found again by its code, edited, and one refused for a bad CPF. What was
''' written is read back from the database and then deleted.
''' </summary>
Public Class ClientesTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ''' <summary>
    ''' Assembly of the program under test, found through frm_Principal's type. Every lookup below
    ''' of a type, field or method by name string goes through it, so a renamed member fails only at
    ''' run time.
    ''' </summary>
    Private Shared ReadOnly Programa_PDV As Assembly = GetType(prj_PDV.frm_Principal).Assembly

    ' The default instance of a window (My.Forms), as the program's own code reaches it.
    Friend Shared Function Janela(Nome As String) As Form
        ' My.MyProject and its Forms property are not public, hence the NonPublic and Static
        ' flags. The Forms object has one property per form, and reading it returns the default
        ' instance, creating it on first access, so the program's own references to that window
        ' and the test's are the same object.
        Dim Formularios = Programa_PDV.GetType("prj_PDV.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' Nome must be a form class name exactly as declared. An unknown name makes GetProperty
        ' return Nothing, and the GetValue call then fails.
        Return CType(Formularios.GetType().GetProperty(Nome).GetValue(Formularios), Form)
    End Function

    ' Opens a window as the menus do (Procedures.CentraMDIFilho checks the user's rights first).
    Friend Shared Sub Abrir(Formulario As Form)
        ' CentraMDIFilho is public and static in Procedures, so no binding flags are needed. It
        ' receives the main window as parent, the window to open and a Long passed as 1L.
        Programa_PDV.GetType("prj_PDV.Procedures").GetMethod("CentraMDIFilho").Invoke(Nothing, {Programa.Principal(), Formulario, 1L})
    End Sub

    ' One of the user's keys (Variaveis.Cd_Novo, Cd_Salvar…) pressed on the window.
    Friend Shared Sub Tecla(Formulario As Form, Nome As String)
        ' The key code is read by name from a field of Variaveis at run time, so the test presses
        ' whatever code the program holds there. CInt accepts the field's numeric type before the
        ' cast to Keys.
        Dim Codigo = CType(CInt(Programa_PDV.GetType("prj_PDV.Variaveis").GetField(Nome).GetValue(Nothing)), Keys)
        ' OnKeyDown is protected, so it is invoked through reflection on the form itself. This
        ' raises the form's KeyDown event directly, without routing through focus or
        ' ProcessCmdKey, so only handlers attached to the form's KeyDown see the key.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Formulario, {New KeyEventArgs(Codigo)})
    End Sub

    ' A box typed into and left: its text set and its Validating raised.
    Friend Shared Sub Digitar(Formulario As Form, Nome As String, Texto As String)
        ' Controls.Find with True searches every nested container. Single throws when the name
        ' matches no control or more than one, which stops the scenario at the first misnamed box.
        Dim Caixa = Formulario.Controls.Find(Nome, True).Single()
        ' Setting Text raises TextChanged before the validation below, so handlers that react to
        ' typing run first.
        Caixa.Text = Texto
        ' OnValidating raises Validating with a fresh CancelEventArgs whose Cancel result is
        ' discarded, so a refused value shows only in what the handler itself displays or notes.
        ' Focus never moves, and Validated is not raised.
        GetType(Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Caixa, {New CancelEventArgs()})
    End Sub

    ''' <summary>
    ''' Returns the text of the single control with that name anywhere in the window. It reads
    ''' labels and boxes back after the program fills them, and the same Single rule as Digitar
    ''' applies.
    ''' </summary>
    Friend Shared Function Texto(Formulario As Form, Nome As String) As String
        Return Formulario.Controls.Find(Nome, True).Single().Text
    End Function

    ' A window the program opens modally (ShowDialog) from the customer's menu: worked once its Load
    ' (which lets messages through) and its Shown are over, then closed as the user closes it.
    Friend Shared Sub NaJanela(Nome As String, Acao As Action(Of Form))
        ' The timer ticks on the UI thread, including inside the nested message loop of the
        ' ShowDialog that the caller's next click or key starts. Every call of NaJanela here
        ' therefore comes before the action that opens the window.
        Dim Relogio As New Timer With {.Interval = 100}
        ' Counts qualifying ticks and is never reset. Five ticks with the window visible and none
        ' of its handlers on the stack, about half a second at the 100 ms interval, must pass
        ' before the action runs.
        Dim Vista = 0
        AddHandler Relogio.Tick, Sub()
                                     Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.Name = Nome AndAlso j.Visible)
                                     ' A stack frame whose method name starts with the form name
                                     ' and an underscore means one of the form's own handlers,
                                     ' such as frm_Contatos_Load, is still running and has let
                                     ' this tick through by pumping messages. Acting then would
                                     ' interleave with that handler, so the tick is skipped.
                                     If f Is Nothing OrElse New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name.StartsWith(Nome & "_")) Then Return
                                     Vista += 1
                                     If Vista < 5 Then Return
                                     ' Disposing the timer first stops further ticks, so the
                                     ' action runs once even if it pumps messages for a while.
                                     Relogio.Dispose()
                                     ' BeginInvoke posts the action to the form's message queue,
                                     ' so it runs from the dialog's loop after this tick returns,
                                     ' not inside the timer callback.
                                     f.BeginInvoke(New MethodInvoker(Sub()
                                                                         Try
                                                                             Programa.Anotar("Aberta: " & f.Text)
                                                                             Acao(f)
                                                                         Catch ex As Exception
                                                                             ' Any exception from the action becomes an "Exceção:
                                                                             ' " note, which the facts reject, instead of
                                                                             ' escaping into the dialog's message loop.
                                                                             Programa.Anotar("Exceção: " & ex.ToString())
                                                                         Finally
                                                                             ' Closing in Finally makes the modal window end, and
                                                                             ' its ShowDialog return to the caller, even when the
                                                                             ' action failed. Otherwise the scenario would wait
                                                                             ' forever.
                                                                             Fechar(f)
                                                                         End Try
                                                                     End Sub))
                                 End Sub
        Relogio.Start()
    End Sub

    ' A window closed, its "not saved" question answered No: the run's own closer (Programa),
    ' which would cancel it, is held meanwhile.
    Friend Shared Sub Fechar(Janela As Form)
        ' Programa keeps a private static timer named Relogio. It is read by reflection so it can
        ' be paused while this window closes.
        Dim Fechador = CType(GetType(Programa).GetField("Relogio", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timer)
        ' A second 100 ms timer answers whatever modal boxes the Close call raises, since those
        ' boxes block until someone answers them.
        Dim Nao As New Timer With {.Interval = 100}
        AddHandler Nao.Tick, Sub()
                                 For Each f In Application.OpenForms.Cast(Of Form).Where(Function(j) j.Visible).ToArray()
                                     ' MessageBoxForm is the message box form of Mono's Windows
                                     ' Forms, and its text lives in the private field msgbox_text.
                                     ' Noting that text lets facts assert on the exact question or
                                     ' warning shown.
                                     If f.GetType().Name = "MessageBoxForm" Then
                                         Programa.Anotar(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                         ' Setting DialogResult on a modal form ends its
                                         ' ShowDialog with that result. Answering No to a "not
                                         ' saved" question leaves the data unsaved.
                                         f.DialogResult = DialogResult.No
                                     ElseIf f.Name = "frm_Erros" Then
                                         ' The program's error window is noted under the "Erro: "
                                         ' prefix with its txt_Erro text, which every fact here
                                         ' checks is absent, and is then closed.
                                         Programa.Anotar("Erro: " & Texto(f, "txt_Erro"))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        ' Order matters: the closer is stopped before the answering timer starts and Close runs.
        ' It is restarted only in Finally, after Close has returned.
        Fechador.Stop()
        Nao.Start()
        Try
            ' Close raises FormClosing, where the window may ask its question modally. The nested
            ' loop of that box is what lets the Nao timer tick.
            Janela.Close()
        Finally
            ' Finally disposes the answering timer and restarts the closer even when Close throws.
            Nao.Dispose()
            Fechador.Start()
        End Try
    End Sub

    ' An item of a window's menus clicked, its menu opened first as the user opens it.
    Friend Shared Sub Menu(Formulario As Form, Nome As String)
        ' The menu item is read from the window's private field named after the designer name with
        ' a leading underscore, the field behind a WithEvents member. The cast throws if that
        ' field holds something other than a ToolStripItem.
        Dim Item = CType(Formulario.GetType().GetField("_" & Nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formulario), ToolStripItem)
        ' A top-level item's OwnerItem is Nothing, and the null-conditional call then opens
        ' nothing. Otherwise the parent drop-down is shown first, as when the user reaches the
        ' item.
        CType(Item.OwnerItem, ToolStripDropDownItem)?.ShowDropDown()
        ' A handler that opens a window modally blocks this call until NaJanela's action has
        ' closed that window.
        Item.PerformClick()
    End Sub

    ' frm_Clientes opened from the main window with the seed's customer 2 found by its code.
    Private Shared Function Cliente() As Form
        ' The main window is shown first because it is the parent that CentraMDIFilho receives.
        Programa.Principal().Show()
        Dim Clientes = Janela("frm_Clientes")
        Abrir(Clientes)
        ' Typing code 2 and raising Validating brings the seed's customer 2, shown in the
        ' assertions as CONSUMIDOR FINAL, into the window. The detail windows then work on that
        ' record.
        Digitar(Clientes, "txt_Codigo", "2")
        Return Clientes
    End Function

    ''' <summary>
    ''' Scenario for Contatos_GravaOContatoDoCliente. The contacts window is armed before its menu
    ''' opens it, and afterwards the saved contact is read back joined to the phone book.
    ''' </summary>
    Private Shared Sub Contatar(Logon As Form)
        Dim Clientes = Cliente()
        ' Armed before the Menu call below, since that click shows frm_Contatos modally and
        ' returns only once the action has run and closed it.
        NaJanela("frm_Contatos", Sub(Contatos)
                                     Digitar(Contatos, "txt_Contato", "MARIA COMPRADORA")
                                     ' The department is typed as code 1. The list and the table
                                     ' show it as COMPRAS, per the assertions.
                                     Digitar(Contatos, "txt_Departamento", "1")
                                     Digitar(Contatos, "txt_DDD", "11")
                                     Digitar(Contatos, "txt_Telefone", "99999-0000")
                                     Tecla(Contatos, "Cd_Salvar")
                                     ' The grid is read inside the action after saving, while the
                                     ' window is still open, and each row becomes a "Na lista: "
                                     ' note.
                                     For Each Linha As DataGridViewRow In CType(Contatos.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView).Rows
                                         Programa.Anotar(String.Format("Na lista: {0} {1} {2}", Linha.Cells("DS_CONTATO").Value, Linha.Cells("NR_TELEFONE").Value, Linha.Cells("DS_DEPARTAMENTO").Value))
                                     Next
                                 End Sub)
        Menu(Clientes, "btn_Contatos")
        ' A client cursor fetches all rows at Open, on the connection VendaTests.Banco returns, so
        ' EOF and MoveNext walk a complete result.
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        ' The LEFT JOIN keeps a contact that has no phone-book row, whose phone then prints as
        ' empty in the note.
        Linhas.Open("SELECT C.DS_CONTATO, C.DS_ENTIDADE, C.DS_DEPARTAMENTO, A.NR_TELEFONE FROM DBO.SEL_ENTIDADES_CONTATOS C LEFT JOIN DBO.TBL_AGENDA_TELEFONICA A ON A.CD_ENTIDADE = C.CD_ENTIDADE", VendaTests.Banco())
        Do Until Linhas.EOF
            Programa.Anotar(String.Format("Contato: {0}, {1}, {2}, agenda {3}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
        ' These deletes clear both tables whole, not only the rows this run wrote.
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_CONTATOS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_AGENDA_TELEFONICA")
    End Sub

    ' A contact of the seed's customer saved in its contacts window (Detalhamento > Contatos): listed
    ' there, written with its department and added to the phone book.
    <Fact>
    Public Sub Contatos_GravaOContatoDoCliente()
        ' Executar runs the scenario and returns every note taken during it, in order, and the
        ' asserts work only on those notes.
        Dim Textos = Programa.Executar(AddressOf Contatar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Aberta: Cadastro de Contatos", Textos)
        Assert.Contains("Na lista: MARIA COMPRADORA 99999-0000 COMPRAS", Textos)
        ' Assert.Equal on the filtered notes requires exactly one "Contato: " line, so a duplicate
        ' contact, or a second phone-book row joined to it, fails the test.
        Assert.Equal({"Contato: MARIA COMPRADORA, CONSUMIDOR FINAL, COMPRAS, agenda 99999-0000"}, Textos.Where(Function(t) t.StartsWith("Contato: ")))
    End Sub



    ''' <summary>
    ''' Types one new customer in the window's field order and saves it with the window's keys. The
    ''' city code typed equals the ibge value that the local CEP service returns, and an empty IE is
    ''' typed as given.
    ''' </summary>
    Private Shared Sub Novo(Clientes As Form, Nome As String, Cpf As String, Ie As String)
        Tecla(Clientes, "Cd_Novo")
        Digitar(Clientes, "txt_Entidade", Nome)
        Digitar(Clientes, "txt_Fantasia", Nome)
        Digitar(Clientes, "txt_Cidade", "3550308")
        Digitar(Clientes, "txt_NrCNPJ", Cpf)
        Digitar(Clientes, "txt_CEP", "01001000")
        Digitar(Clientes, "txt_Endereco", "RUA DIREITA")
        Digitar(Clientes, "txt_Numero", "10")
        Digitar(Clientes, "txt_Bairro", "CENTRO")
        Digitar(Clientes, "txt_IE", Ie)
        Tecla(Clientes, "Cd_Salvar")
        ' The code shown in lbl_Cod after saving is noted, and Cadastrar reads it again for the
        ' first customer so it can look that customer up later.
        Programa.Anotar(String.Format("Gravado: {0} código {1}", Nome, Texto(Clientes, "lbl_Cod")))
    End Sub

    ' The CEP service (an outside server, Mivorio.ViaCep at the setting ViaCep.Url) answered here
    ' for the seed's city.
    Private Shared Function ServicoCep() As Net.HttpListener
        Dim Servico As New Net.HttpListener()
        ' HttpListener prefixes must end with a slash. This one answers any path on port 18765 of
        ' localhost.
        Servico.Prefixes.Add("http://localhost:18765/")
        Servico.Start()
        ' BeginGetContext arms one asynchronous accept, with the listener as state so Responder
        ' can reach it. Responder re-arms the accept for each request.
        Servico.BeginGetContext(AddressOf Responder, Servico)
        ' Pointing ViaCep.Url here sends the window's CEP lookups to this listener.
        Configurar("http://localhost:18765/")
        Return Servico
    End Function

    ' ViaCep.Url set in the program's loaded settings (Mono's client configuration, whose
    ' appSettings every read copies), or taken out.
    Private Shared Sub Configurar(Url As String)
        ' ConfigurationSystem is a non-public static property of ConfigurationManager, and its
        ' Configuration property holds the configuration already loaded. Changing its AppSettings
        ' affects what the program reads afterwards, with no file written.
        Dim Sistema = GetType(Configuration.ConfigurationManager).GetProperty("ConfigurationSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim Arquivo = CType(Sistema.GetType().GetProperty("Configuration", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Sistema), Configuration.Configuration)
        ' Removing first leaves at most one ViaCep.Url entry whatever the earlier state. Removing
        ' a missing key does nothing.
        Arquivo.AppSettings.Settings.Remove("ViaCep.Url")
        ' An empty Url, as Cadastrar passes from its Finally, only removes the setting.
        If Url <> "" Then Arquivo.AppSettings.Settings.Add("ViaCep.Url", Url)
    End Sub

    Private Shared Sub Responder(Resultado As IAsyncResult)
        Dim Servico = CType(Resultado.AsyncState, Net.HttpListener)
        ' Stopping the listener completes the pending accept, and EndGetContext would then throw.
        ' This check ends the chain of callbacks instead.
        If Not Servico.IsListening Then Return
        Dim Contexto = Servico.EndGetContext(Resultado)
        ' The next accept is armed before this answer is written, so a request that arrives
        ' meanwhile is still served.
        Servico.BeginGetContext(AddressOf Responder, Servico)
        ' The same JSON body answers every request, whatever CEP is asked for. Its ibge value
        ' equals the city code that Novo types.
        Dim Corpo = Text.Encoding.UTF8.GetBytes("{""cep"":""01001-000"",""logradouro"":""Praça da Sé"",""bairro"":""Sé"",""localidade"":""São Paulo"",""uf"":""SP"",""ibge"":""3550308""}")
        Contexto.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
        ' Closing the response sends it with the default status 200. No content type is set.
        Contexto.Response.Close()
    End Sub

    ''' <summary>
    ''' Scenario for Clientes_GravaLocalizaAlteraERecusaCpfInvalido. Everything after the CEP
    ''' service starts is inside Try, so the listener, the ViaCep.Url setting and the three
    ''' customers' rows are removed even when a step throws.
    ''' </summary>
    Private Shared Sub Cadastrar(Logon As Form)
        Dim Cep = ServicoCep()
        Programa.Principal().Show()
        Dim Clientes = Janela("frm_Clientes")
        Try
            Abrir(Clientes)
            ' Visible is noted with the title, so the fact can check that the window actually
            ' opened after the rights check.
            Programa.Anotar("Aberta: " & Clientes.Visible & " " & Clientes.Text)
            Novo(Clientes, "CLIENTE UM", "45997418000153", "110042490114")
            ' The first customer's code is kept from lbl_Cod so it can be looked up after the
            ' other two saves.
            Dim Primeiro = Texto(Clientes, "lbl_Cod")
            Novo(Clientes, "CLIENTE DOIS", "73152846000110", "")
            ' The fact expects this third document to be refused. It asserts the window's
            ' validation message and that no row with this number exists.
            Novo(Clientes, "CLIENTE RUIM", "11144477700", "")
            ' The first one found again by its code, edited and saved.
            Tecla(Clientes, "Cd_Cancelar")
            ' This runs after the cancel key above, which leaves the refused entry unsaved, so the
            ' typed code is looked up rather than edited into it.
            Digitar(Clientes, "txt_Codigo", Primeiro)
            ' lbl_Cidade shows the city and state found from the code, which the fact expects as
            ' SAO PAULO/SP. The CNPJ and IE come back masked.
            Programa.Anotar(String.Format("Achado: {0}, {1}, {2}, {3}", Texto(Clientes, "txt_Entidade"), Texto(Clientes, "txt_NrCNPJ"), Texto(Clientes, "txt_IE"), Texto(Clientes, "lbl_Cidade")))
            Tecla(Clientes, "Cd_Editar")
            Digitar(Clientes, "txt_Fantasia", "PRIMEIRO")
            Tecla(Clientes, "Cd_Salvar")
            Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
            ' Rows are read back by the unformatted number and ordered by code, so the notes
            ' follow save order. The refused document has no row, which the two-line Assert.Equal
            ' checks.
            Linhas.Open("SELECT DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_UF FROM DBO.SEL_CLIENTES WHERE NR_CPFCNPJ_SEM_FORMATO IN ('45997418000153', '73152846000110', '11144477700') ORDER BY CD_ENTIDADE", VendaTests.Banco())
            Do Until Linhas.EOF
                Programa.Anotar(String.Format("Linha: {0}, {1}, {2}, {3}, {4}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value, Linhas.Fields(4).Value))
                Linhas.MoveNext()
            Loop
            Linhas.Close()
        Finally
            ' The listener stops before the setting is removed, so no callback serves a request
            ' afterwards.
            Cep.Stop()
            Configurar("")
            ' Deleting by the three numbers removes only this run's customers and leaves the
            ' seed's rows.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES WHERE NR_CPFCNPJ_SEM_FORMATO IN ('45997418000153', '73152846000110', '11144477700')")
        End Try
    End Sub

    ' ADMIN opens the window with every right (no read-only title, no refusal); two customers are
    ' saved (the SP IE masked by the state's mask, a blank IE kept as ISENTO), the bad CPF is refused
    ' with the window's message, and the first one, found by its code, takes the edit.
    <Fact>
    Public Sub Clientes_GravaLocalizaAlteraERecusaCpfInvalido()
        Dim Textos = Programa.Executar(AddressOf Cadastrar)
        Assert.Contains("Aberta: True Cadastro de Clientes", Textos)
        ' No note may contain the licence refusal text or an error. This shows the window passed
        ' the licence check and opened with ADMIN's rights.
        Assert.DoesNotContain(Textos, Function(t) t.Contains("PROGRAMA NÃO CADASTRADO") OrElse t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", Textos)
        ' The found record comes back masked: the CNPJ with dots, slash and dash, and the SP IE
        ' grouped in threes.
        Assert.Contains("Achado: CLIENTE UM, 45.997.418/0001-53, 110.042.490.114, SAO PAULO/SP", Textos)
        ' Exactly two rows, in code order. The edit changed only the first customer's trade name,
        ' and the second customer's empty IE was stored as ISENTO.
        Assert.Equal({"Linha: CLIENTE UM, PRIMEIRO, 45.997.418/0001-53, 110.042.490.114, SP",
                      "Linha: CLIENTE DOIS, CLIENTE DOIS, 73.152.846/0001-10, ISENTO, SP"}, Textos.Where(Function(t) t.StartsWith("Linha: ")))
    End Sub

    ''' <summary>
    ''' Scenario for AnaliseCredito_GravaOLimiteEOHistorico on customer 2. Cd_Editar comes before
    ''' the fields are typed, and the window's values are noted before it closes.
    ''' </summary>
    Private Shared Sub Analisar(Logon As Form)
        Dim Clientes = Cliente()
        NaJanela("frm_Analise_Credito", Sub(Analise)
                                            Tecla(Analise, "Cd_Editar")
                                            ' Dates and amounts are typed day first and with a
                                            ' decimal comma, the form the window and the expected
                                            ' notes use.
                                            Digitar(Analise, "txt_DtFundacao", "01/02/2010")
                                            Digitar(Analise, "txt_VlFaturamento_Anual", "120000")
                                            Digitar(Analise, "txt_VlLimite_Credito", "1500")
                                            Tecla(Analise, "Cd_Salvar")
                                            ' This note is not asserted. The fact checks the
                                            ' database row instead.
                                            Programa.Anotar(String.Format("Na janela: {0}, {1}", Texto(Analise, "lbl_Entidade"), Texto(Analise, "txt_VlLimite_Credito")))
                                        End Sub)
        Menu(Clientes, "btn_AnaliseDeCredito")
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        ' The LEFT JOIN still yields the analysis when no history row exists, with the history
        ' columns empty. Both sides are limited to customer 2.
        Linhas.Open("SELECT A.DT_FUNDACAO, A.VL_FATURAMENTO_ANUAL, A.VL_LIMITE, H.VL_LIMITE_ANTERIOR, H.VL_LIMITE_ATUAL, H.DS_LOGIN FROM DBO.SEL_ANALISE_CREDITO A LEFT JOIN DBO.SEL_ENTIDADES_LIMITE_CREDITO_HISTORICO H ON H.CD_ENTIDADE = A.CD_ENTIDADE WHERE A.CD_ENTIDADE = 2", VendaTests.Banco())
        Do Until Linhas.EOF
            ' The format strings give day/month/year and two decimals. The decimal comma in the
            ' expected "120000,00" comes from the run's culture.
            Programa.Anotar(String.Format("Análise: {0:dd/MM/yyyy}, {1:0.00}, {2:0.00}, limite de {3:0.00} a {4:0.00} por {5}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value, Linhas.Fields(4).Value, Linhas.Fields(5).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO_HISTORICO")
    End Sub

    ' The credit analysis of the seed's customer (Detalhamento > Análise de Crédito) edited and
    ' saved: the founding date, yearly revenue and limit written, and the limit's change kept in
    ' its history.
    <Fact>
    Public Sub AnaliseCredito_GravaOLimiteEOHistorico()
        Dim Textos = Programa.Executar(AddressOf Analisar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Aberta: Análise de Crédito", Textos)
        ' One row only: the history holds a single change, from 0,00 to the 1500,00 typed,
        ' recorded under ADMIN's login.
        Assert.Equal({"Análise: 01/02/2010, 120000,00, 1500,00, limite de 0,00 a 1500,00 por ADMIN"}, Textos.Where(Function(t) t.StartsWith("Análise: ")))
    End Sub

    ''' <summary>
    ''' Scenario for AnaliseCredito_ExcluiAAnaliseComSuasGarantias. A guarantee is saved through its
    ''' tab's own button, then the whole analysis is deleted, and the counts in both tables for
    ''' customer 2 are noted.
    ''' </summary>
    Private Shared Sub Excluir_Analise(Logon As Form)
        Dim Clientes = Cliente()
        NaJanela("frm_Analise_Credito", Sub(Analise)
                                            Tecla(Analise, "Cd_Editar")
                                            Digitar(Analise, "txt_Garantia", "AVAL DO SOCIO")
                                            Menu(Analise, "btn_Salvar_Garantia")
                                            ' The confirmation text is registered in Programa.Sim
                                            ' before the key and cleared right after. It is built
                                            ' from lbl_Entidade and must match the question
                                            ' exactly, including the line break.
                                            Programa.Sim.Add("Confirma Exclusão dos Dados de Análise de Crédito da Entidade : " & Texto(Analise, "lbl_Entidade") & "?" & vbCrLf & "TODAS AS INFORMAÇÕES SERÃO EXCLUÍDAS!")
                                            Tecla(Analise, "Cd_Excluir")
                                            Programa.Sim.Clear()
                                        End Sub)
        Menu(Clientes, "btn_AnaliseDeCredito")
        ' Both counts come from one row. AnotarLinhas writes each column as its name and value,
        ' with numbers in two decimals, as the expected "ANALISES 0,00" shows.
        VendaTests.AnotarLinhas("Restam: ", "SELECT (SELECT COUNT(*) FROM DBO.TBL_ANALISE_CREDITO WHERE CD_ENTIDADE = 2) AS ANALISES, (SELECT COUNT(*) FROM DBO.TBL_ANALISE_CREDITO_GARANTIA WHERE CD_ENTIDADE = 2) AS GARANTIAS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_GARANTIA")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO")
    End Sub

    ' A guarantee saved in its tab, then the analysis deleted (Excluir, confirmed): all of it goes,
    ' the guarantee too.
    <Fact>
    Public Sub AnaliseCredito_ExcluiAAnaliseComSuasGarantias()
        Dim Textos = Programa.Executar(AddressOf Excluir_Analise)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Both counts must be zero. The test deletes neither table before counting, so the
        ' analysis deletion must have removed the guarantee too.
        Assert.Equal({"Restam: ANALISES 0,00, GARANTIAS 0,00"}, Textos.Where(Function(t) t.StartsWith("Restam: ")))
    End Sub

    ''' <summary>
    ''' Scenario for Clientes_AbreAsJanelasDoClienteEGravaComentarioEPessoaAutorizada. Each detail
    ''' window is armed with NaJanela just before its own menu item, one at a time, because each
    ''' click blocks until that window closes.
    ''' </summary>
    Private Shared Sub Detalhar(Logon As Form)
        Dim Clientes = Cliente()
        NaJanela("frm_Clientes_Comentarios", Sub(Comentarios)
                                                 Digitar(Comentarios, "txt_Comentarios", "PAGA EM DIA")
                                                 Tecla(Comentarios, "Cd_Salvar")
                                             End Sub)
        Menu(Clientes, "btn_Detalhamento_Comentarios")
        NaJanela("frm_Entidades_Pessoas_Autorizadas", Sub(Pessoas)
                                                          ' The authorised person is typed as entity code 2,
                                                          ' the same seed customer, shown in the assertion as
                                                          ' CONSUMIDOR FINAL.
                                                          Digitar(Pessoas, "txt_Pessoa_Autorizada", "2")
                                                          Digitar(Pessoas, "txt_vlAutorizado", "500,00")
                                                          Tecla(Pessoas, "Cd_Salvar")
                                                      End Sub)
        Menu(Clientes, "btn_Pessoas_Autorizadas_Crediario")
        ' An empty action: the window only has to open and close without an error note, and
        ' NaJanela still notes its title.
        NaJanela("frm_Busca_Dados_SEFAZ", Sub(f)
                                          End Sub)
        Menu(Clientes, "btn_Importar_Cadastro_Sefaz_RS")
        ' Serasa's pending debts are looked up for a customer being typed in, by its CNPJ.
        Tecla(Clientes, "Cd_Novo")
        Digitar(Clientes, "txt_Entidade", "CLIENTE NOVO")
        Digitar(Clientes, "txt_NrCNPJ", "45997418000153")
        NaJanela("frm_Consulta_Pendencias_Serasa", Sub(f)
                                                   End Sub)
        Menu(Clientes, "btn_Serasa_Consulta_Pendencias")
        ' The window still holds the unsaved new customer. Fechar answers its question with No, so
        ' that customer is never written.
        Fechar(Clientes)
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        ' The views are read without a filter, and the fact expects exactly one row from each, so
        ' only this run's rows may exist.
        Linhas.Open("SELECT CD_ENTIDADE, CD_ITEM, DS_COMENTARIO, DS_LOGIN FROM DBO.SEL_ENTIDADES_COMENTARIOS", VendaTests.Banco())
        Do Until Linhas.EOF
            Programa.Anotar(String.Format("Comentário: cliente {0}, item {1}, {2}, por {3}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
        Linhas.Open("SELECT CD_ENTIDADE, CD_ITEM, DS_ENTIDADE_AUTORIZADA, VL_PERMITIDO, DS_LOGIN FROM DBO.SEL_ENTIDADES_PESSOAS_AUTORIZADAS", VendaTests.Banco())
        Do Until Linhas.EOF
            ' VL_PERMITIDO is formatted with two decimals, giving the "500,00" the fact expects
            ' from the typed value.
            Programa.Anotar(String.Format("Autorizada: cliente {0}, item {1}, {2}, {3:0.00}, por {4}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value, Linhas.Fields(3).Value, Linhas.Fields(4).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_COMENTARIOS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS")
    End Sub

    ' The customer window's other windows, each from its menu: a comment and a person authorised to
    ' buy on the customer's account (up to 500,00) saved, the SEFAZ import and Serasa's pending debts
    ' opened without an error.
    <Fact>
    Public Sub Clientes_AbreAsJanelasDoClienteEGravaComentarioEPessoaAutorizada()
        Dim Textos = Programa.Executar(AddressOf Detalhar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Equal({"Aberta: Cadastro de Comentários de Clientes", "Aberta: Pessoas Autorizadas para Compra",
                      "Aberta: Importar Dados - SEFAZ", "Aberta: Consulta Pendências Serasa"}, Textos.Where(Function(t) t.StartsWith("Aberta: ")))
        ' Item 1 in both notes: the customer's first comment and first authorised person are
        ' numbered from 1.
        Assert.Equal({"Comentário: cliente 2, item 1, PAGA EM DIA, por ADMIN"}, Textos.Where(Function(t) t.StartsWith("Comentário: ")))
        Assert.Equal({"Autorizada: cliente 2, item 1, CONSUMIDOR FINAL, 500,00, por ADMIN"}, Textos.Where(Function(t) t.StartsWith("Autorizada: ")))
    End Sub

    ' A comment of the window's list opened as the user opens it, by a double click on its row.
    Private Shared Sub Abrir_Comentario(Comentarios As Form, Linha As Integer)
        Dim Grade = CType(Comentarios.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
        ' CurrentCell must be a visible cell, and setting a hidden one throws, so the row's first
        ' visible cell is chosen. This also makes that row current for the double click.
        Grade.CurrentCell = Grade.Rows(Linha).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        ' Raises the grid's DoubleClick event, as a real double click would, with the chosen row
        ' already current.
        GetType(DataGridView).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
    End Sub

    ' Three comments of the seed's customer saved, the first one edited and the second one deleted
    ' in the comments window (Detalhamento > Comentários).
    Private Shared Sub Renumerar(Logon As Form)
        Dim Clientes = Cliente()
        NaJanela("frm_Clientes_Comentarios", Sub(Comentarios)
                                                 For Each Comentario In {"PRIMEIRO", "SEGUNDO", "TERCEIRO"}
                                                     ' Cd_Novo before each comment starts a new item, as
                                                     ' the user would, rather than continuing from the
                                                     ' one just saved.
                                                     Tecla(Comentarios, "Cd_Novo")
                                                     Digitar(Comentarios, "txt_Comentarios", Comentario)
                                                     Tecla(Comentarios, "Cd_Salvar")
                                                 Next
                                                 ' Grid rows count from 0: index 0 opens the first
                                                 ' row listed, and index 1 opens the second.
                                                 Abrir_Comentario(Comentarios, 0)
                                                 Tecla(Comentarios, "Cd_Editar")
                                                 Digitar(Comentarios, "txt_Comentarios", "PRIMEIRO EM DIA")
                                                 Tecla(Comentarios, "Cd_Salvar")
                                                 Abrir_Comentario(Comentarios, 1)
                                                 Tecla(Comentarios, "Cd_Editar")
                                                 ' The deletion question quotes the item's text, so
                                                 ' expecting SEGUNDO checks that row 1 held the
                                                 ' second comment when it was deleted.
                                                 Programa.Sim.Add("Confirma Exclusão do Item : SEGUNDO?")
                                                 Tecla(Comentarios, "Cd_Excluir")
                                             End Sub)
        Try
            Menu(Clientes, "btn_Detalhamento_Comentarios")
            ' Rows are ordered by item number and then text, so the notes follow the numbering the
            ' fact checks.
            VendaTests.AnotarLinhas("Comentário: ", "SELECT CD_ITEM, DS_COMENTARIO FROM DBO.TBL_ENTIDADES_COMENTARIOS ORDER BY CD_ITEM, DS_COMENTARIO")
        Finally
            ' Clearing Sim in Finally keeps the registered answer from carrying into later
            ' scenarios, even when a step fails.
            Programa.Sim.Clear()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_COMENTARIOS")
        End Try
    End Sub

    ' The comments left after the deletion are numbered 1 and 2 in their order, whatever order the
    ' database returns them in after the edit.
    <Fact>
    Public Sub Comentarios_ExcluidoUmItemRenumeraOsDemaisEmOrdem()
        Dim Textos = Programa.Executar(AddressOf Renumerar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Confirma Exclusão do Item : SEGUNDO?", Textos)
        ' Worked case: the edit kept PRIMEIRO EM DIA as item 1, and TERCEIRO, item 3 before the
        ' deletion, became item 2.
        Assert.Equal({"Comentário: CD_ITEM 1,00, DS_COMENTARIO PRIMEIRO EM DIA", "Comentário: CD_ITEM 2,00, DS_COMENTARIO TERCEIRO"}, Textos.Where(Function(t) t.StartsWith("Comentário: ")))
    End Sub

    ' Three people authorised for the seed's customer, the first one's limit then changed and the
    ' second one deleted: the two left are numbered 1 and 2 again, in their order.
    Private Shared Sub Renumerar_Autorizadas(Logon As Form)
        Dim Clientes = Cliente()
        ' The name quoted is that of entity 6, the second person added, which is the one deleted.
        ' The answer is registered before the window opens, because the whole session runs inside
        ' NaJanela's action.
        Programa.Sim.Add("Confirma Exclusão do Vendedor : CLIENTE A PRAZO?")
        NaJanela("frm_Entidades_Pessoas_Autorizadas", Sub(Pessoas)
                                                          Dim Grade = CType(Pessoas.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView)
                                                          Dim Item = Sub(Linha As Integer)
                                                                         ' The first visible column's index is taken from the
                                                                         ' Columns collection and used to pick the cell.
                                                                         ' Setting a hidden cell as current throws.
                                                                         Grade.CurrentCell = Grade.Rows(Linha).Cells(Grade.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.Visible).Index)
                                                                         ' Control's OnDoubleClick is virtual, so invoking it
                                                                         ' on the grid runs the grid's override and raises
                                                                         ' its DoubleClick event.
                                                                         GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {EventArgs.Empty})
                                                                     End Sub
                                                          ' Entity codes 2, 6 and 20 are added in that order
                                                          ' at 100,00 each, becoming items 1, 2 and 3.
                                                          For Each Codigo In {"2", "6", "20"}
                                                              Tecla(Pessoas, "Cd_Novo")
                                                              Digitar(Pessoas, "txt_Pessoa_Autorizada", Codigo)
                                                              Digitar(Pessoas, "txt_vlAutorizado", "100,00")
                                                              Tecla(Pessoas, "Cd_Salvar")
                                                          Next
                                                          Item(0)
                                                          Tecla(Pessoas, "Cd_Editar")
                                                          Digitar(Pessoas, "txt_vlAutorizado", "150,00")
                                                          Tecla(Pessoas, "Cd_Salvar")
                                                          Item(1)
                                                          Tecla(Pessoas, "Cd_Editar")
                                                          ' Cd_Excluir on row 1, entity 6, asks the question
                                                          ' registered in Programa.Sim above.
                                                          Tecla(Pessoas, "Cd_Excluir")
                                                      End Sub)
        Menu(Clientes, "btn_Pessoas_Autorizadas_Crediario")
        Programa.Sim.Clear()
        Dim Linhas As New ADODB.Recordset With {.CursorLocation = ADODB.CursorLocationEnum.adUseClient}
        ' Rows are ordered by entity code rather than by item, so the fact checks that entity 20
        ' ended up as item 2.
        Linhas.Open("SELECT CD_ENTIDADE_AUTORIZADA, CD_ITEM, VL_PERMITIDO FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS ORDER BY CD_ENTIDADE_AUTORIZADA", VendaTests.Banco())
        Do Until Linhas.EOF
            Programa.Anotar(String.Format("Autorizada: {0}, item {1}, {2:0.00}", Linhas.Fields(0).Value, Linhas.Fields(1).Value, Linhas.Fields(2).Value))
            Linhas.MoveNext()
        Loop
        Linhas.Close()
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ENTIDADES_PESSOAS_AUTORIZADAS")
    End Sub

    ''' <summary>
    ''' Fact for Renumerar_Autorizadas. The confirmation naming the deleted person must have been
    ''' shown, and the two people left must be numbered without a gap.
    ''' </summary>
    <Fact>
    Public Sub PessoasAutorizadas_RenumeraOsItensAoExcluir()
        Dim Textos = Programa.Executar(AddressOf Renumerar_Autorizadas)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("Confirma Exclusão do Vendedor : CLIENTE A PRAZO?", Textos)
        ' Worked case: before the deletion, entity 2 was item 1 at 150,00, entity 6 was item 2 and
        ' entity 20 was item 3. After deleting 6, item 3 becomes 2 and keeps its 100,00.
        Assert.Equal({"Autorizada: 2, item 1, 150,00", "Autorizada: 20, item 2, 100,00"}, Textos.Where(Function(t) t.StartsWith("Autorizada: ")))
    End Sub

    ' The other customer windows as the program opens them: the simplified customer window (the
    ' customers' menu opens it for a user whose NR_TELA_CLIENTES_ABRIR is 1), the received cheques
    ' (as the notes' payment opens them) and the authorisation asked for when a user lacks a right.
    Private Shared Sub Abrir_Outras(Logon As Form)
        Programa.Principal().Show()
        ' User 1's NR_TELA_CLIENTES_ABRIR is set to 1 for the menu click below and set back to
        ' NULL in Finally, even if the menu step fails.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET NR_TELA_CLIENTES_ABRIR = 1 WHERE CD_CODUSUARIO = 1")
        Try
            NaJanela("frm_Clientes_Simplificado", Sub(f)
                                                  End Sub)
            ' The same Menu helper clicks mnu_Cadastros_Clientes on the main window, which shows
            ' the simplified window modally. NaJanela closes it with an empty action.
            Menu(Programa.Principal(), "mnu_Cadastros_Clientes")
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET NR_TELA_CLIENTES_ABRIR = NULL WHERE CD_CODUSUARIO = 1")
        End Try
        Dim Cheques = Janela("frm_Financeiro_Cheques_Recebidos")
        Abrir(Cheques)
        ' DoEvents lets the window's pending Load and Shown messages run before its title is noted
        ' and it is closed.
        Application.DoEvents()
        Programa.Anotar("Aberta: " & Cheques.Text)
        ' Fechar rather than a plain Close, so any question the window asks on closing is
        ' answered.
        Fechar(Cheques)
        NaJanela("frm_Autoriza_Credito", Sub(f)
                                         End Sub)
        ' Centra_Pesquisa_Sem_Maximizar is public and static in Procedures and receives the
        ' authorisation window's default instance. NaJanela was armed just before, so the window
        ' is closed once shown.
        Programa_PDV.GetType("prj_PDV.Procedures").GetMethod("Centra_Pesquisa_Sem_Maximizar").Invoke(Nothing, {Janela("frm_Autoriza_Credito")})
    End Sub

    ''' <summary>
    ''' Fact for Abrir_Outras. The three titles must appear in this order, one per window, showing
    ''' that each window opened and closed in turn.
    ''' </summary>
    <Fact>
    Public Sub Clientes_AbreAsOutrasJanelas()
        Dim Textos = Programa.Executar(AddressOf Abrir_Outras)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Equal({"Aberta: Cadastro Simplificado de Clientes", "Aberta: Digitação de Cheques Recebidos - Terceiros", "Aberta: AUTORIZAÇÃO"}, Textos.Where(Function(t) t.StartsWith("Aberta: ")))
    End Sub

    ' The summary history of the seed's credit customer (Detalhamento > Histórico Resumido).
    Private Shared Sub Historico(Logon As Form)
        Programa.Principal().Show()
        Dim Clientes = Janela("frm_Clientes")
        Abrir(Clientes)
        ' Customer 6 is the seed's credit customer with titles. It is also the recipient in
        ' Enviar.
        Digitar(Clientes, "txt_Codigo", "6")
        NaJanela("frm_Historico_Clientes_Resumido", Sub(f)
                                                        ' Cell values are read by column name, and VL_TITULO
                                                        ' is formatted with two decimals.
                                                        For Each Linha As DataGridViewRow In CType(f.Controls.Find("dgv_Titulos", True).Single(), DataGridView).Rows
                                                            Programa.Anotar(String.Format("Título: {0}/{1} {2:0.00}", Linha.Cells("NR_DOCUMENTO").Value, Linha.Cells("NR_PARCELA").Value, Linha.Cells("VL_TITULO").Value))
                                                        Next
                                                    End Sub)
        Menu(Clientes, "btn_HistoricoResumido")
    End Sub

    ' Its titles are listed, the latest first.
    <Fact>
    Public Sub Historico_ListaOsTitulosDoCliente()
        Dim Textos = Programa.Executar(AddressOf Historico)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        ' Latest first: document 103 comes before 102 and 101, each as instalment 1.
        Assert.Equal({"Título: 103/1 30,00", "Título: 102/1 50,00", "Título: 101/1 100,00"}, Textos.Where(Function(t) t.StartsWith("Título: ")))
    End Sub

    ' The file dialog (Mono's CommonDialog form) answered with a file, once it shows.
    Friend Shared Sub Escolher(Arquivo As String)
        ' Armed before the click that shows the file dialog. The 300 ms poll finds the dialog by a
        ' type name containing DialogForm, the form Mono's file dialogs use.
        Dim Relogio As New Timer With {.Interval = 300}
        AddHandler Relogio.Tick, Sub()
                                     Dim Dialogo = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.GetType().FullName.Contains("DialogForm") AndAlso j.Visible)
                                     If Dialogo Is Nothing Then Return
                                     ' The timer is disposed before acting, so the PerformClick
                                     ' below, which may pump messages, cannot re-enter this
                                     ' handler.
                                     Relogio.Dispose()
                                     Dim Todos As New List(Of Control)
                                     Dim Pilha As New Stack(Of Control)(Dialogo.Controls.Cast(Of Control))
                                     Do While Pilha.Count > 0
                                         Todos.Add(Pilha.Pop())
                                         For Each c As Control In Todos.Last().Controls
                                             Pilha.Push(c)
                                         Next
                                     Loop
                                     ' The first editable combo box, the one with DropDown style,
                                     ' takes the path. The button is then matched by its exact
                                     ' text "Open" and clicked to accept that path.
                                     Todos.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Arquivo
                                     Todos.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                 End Sub
        Relogio.Start()
    End Sub

    ' The customer's documents (Importar Documento): a folder saved from the import window's folder
    ' link, then a file chosen, named and saved into it.
    Private Shared Sub Importar(Logon As Form)
        ' The file is written to the temp folder so the dialog picks a real file whose content can
        ' be compared later.
        Dim Arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "contrato.txt")
        IO.File.WriteAllText(Arquivo, "CONTRATO DE CREDITO")
        Dim Clientes = Cliente()
        ' Pasta carries the new folder's code out of the inner window's action into the outer one,
        ' through the closure.
        Dim Pasta = ""
        NaJanela("frm_Importar_Arquivos", Sub(Documentos)
                                              ' Armed inside the outer action, before the link
                                              ' click that opens the folders window modally from
                                              ' within the import window.
                                              NaJanela("frm_Biblioteca_Documentos_Pastas", Sub(Pastas)
                                                                                               Tecla(Pastas, "Cd_Novo")
                                                                                               Digitar(Pastas, "txt_Pasta", "CONTRATOS")
                                                                                               Tecla(Pastas, "Cd_Salvar")
                                                                                               Pasta = Texto(Pastas, "lbl_Cod")
                                                                                           End Sub)
                                              Dim Link = Documentos.Controls.Find("lkb_Pasta", True).Single()
                                              ' OnLinkClicked is protected. Invoking it with event
                                              ' args holding no link raises LinkClicked as a click
                                              ' would, and it returns only after the folders
                                              ' window has closed.
                                              GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Nothing)})
                                              ' This runs after the folders window has closed, so
                                              ' Pasta now holds that window's lbl_Cod.
                                              Digitar(Documentos, "txt_Pasta", Pasta)
                                              Digitar(Documentos, "txt_Arquivo", "CONTRATO")
                                              ' Escolher is armed before btn_Buscar, whose click
                                              ' opens the file dialog and blocks until Escolher
                                              ' clicks Open.
                                              Escolher(Arquivo)
                                              CType(Documentos.Controls.Find("btn_Buscar", True).Single(), Button).PerformClick()
                                              Tecla(Documentos, "Cd_Salvar")
                                              Programa.Anotar(String.Format("Documentos do cliente: {0}, pasta {1}", Texto(Documentos, "ed_NrItens"), Texto(Documentos, "lbl_Pasta")))
                                          End Sub)
        Menu(Clientes, "btn_Importar_Doc")
        ' convert_from with 'UTF8' is PostgreSQL's conversion of the stored bytes to text, which
        ' lets the fact compare the whole file content.
        VendaTests.AnotarLinhas("Arquivo: ", "SELECT DS_ARQUIVO, DS_EXTENSAO_ARQUIVO, DS_FORM, CD_REFERENCIA, DS_PASTA, convert_from(IM_ARQUIVO, 'UTF8') AS DS_CONTEUDO, DS_LOGIN FROM DBO.SEL_BIBLIOTECA_DOCUMENTOS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_BIBLIOTECA_DOCUMENTOS_PASTAS")
    End Sub

    ' The file is kept whole in the new folder, with the customer it belongs to.
    <Fact>
    Public Sub Documentos_ImportaUmArquivoDoClienteNumaPastaNova()
        Dim Textos = Programa.Executar(AddressOf Importar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Equal({"Aberta: Importar Documentos / Biblioteca de Documentos", "Aberta: Cadastro de Pastas de Documentos"}, Textos.Where(Function(t) t.StartsWith("Aberta: ")))
        Assert.Contains("Documentos do cliente: 1, pasta CONTRATOS", Textos)
        ' DS_FORM frm_Clientes and CD_REFERENCIA 2 tie the document to the customer window and to
        ' customer 2. The extension comes from the chosen file.
        Assert.Equal({"Arquivo: DS_ARQUIVO CONTRATO, DS_EXTENSAO_ARQUIVO .txt, DS_FORM frm_Clientes, CD_REFERENCIA 2,00, DS_PASTA CONTRATOS, DS_CONTEUDO CONTRATO DE CREDITO, DS_LOGIN ADMIN"},
                     Textos.Where(Function(t) t.StartsWith("Arquivo: ")))
    End Sub

    ' A mail server on this machine (SMTP is an outside server; the user's DS_SMTP and NR_PORTA point
    ' here): it takes one message and notes its sender, recipient and subject.
    Private Shared Function Correio(Porta As Integer) As Net.Sockets.TcpListener
        ' Listens on loopback only, on the port that NR_PORTA is set to, and the thread below
        ' serves a single connection.
        Dim Servidor As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, Porta)
        Servidor.Start()
        ' A background thread, so it never keeps the process alive when no client connects.
        Dim Tarefa As New Threading.Thread(Sub()
                                              ' Any exception ends the thread silently, including
                                              ' the one AcceptTcpClient throws when Stop is called
                                              ' while it waits.
                                              Try
                                                  ' AutoFlush sends each reply at once, and NewLine is
                                                  ' CRLF, the line ending SMTP uses.
                                                  Using Conexao = Servidor.AcceptTcpClient(), Fluxo = Conexao.GetStream(), Leitor As New IO.StreamReader(Fluxo), Escritor As New IO.StreamWriter(Fluxo) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                      ' 220 is the greeting an SMTP client waits for
                                                      ' before sending its first command.
                                                      Escritor.WriteLine("220 localhost")
                                                      Dim Dados = False
                                                      Do
                                                          Dim Linha = Leitor.ReadLine()
                                                          ' End of stream or QUIT ends the session. QUIT gets
                                                          ' no reply here, and the Using block closes the
                                                          ' connection.
                                                          If Linha Is Nothing OrElse Linha.StartsWith("QUIT") Then Exit Do
                                                          If Dados Then
                                                              ' A lone dot ends the message body, and the server
                                                              ' then accepts the message with 250.
                                                              If Linha = "." Then
                                                                  Dados = False
                                                                  Escritor.WriteLine("250 OK")
                                                              ElseIf Linha.StartsWith("Subject:") Then
                                                                  ' Only the Subject header of the body is noted, so
                                                                  ' facts see it behind the "SMTP " prefix.
                                                                  Programa.Anotar("SMTP " & Linha)
                                                              End If
                                                          ElseIf Linha.StartsWith("DATA") Then
                                                              ' After DATA, lines are body lines until the dot.
                                                              ' The 354 reply tells the client to start sending
                                                              ' them.
                                                              Dados = True
                                                              Escritor.WriteLine("354 OK")
                                                          Else
                                                              ' Every other command, EHLO or HELO included, gets a
                                                              ' plain 250 OK, so no extension such as
                                                              ' authentication is offered.
                                                              If Linha.StartsWith("MAIL") OrElse Linha.StartsWith("RCPT") Then Programa.Anotar("SMTP " & Linha)
                                                              Escritor.WriteLine("250 OK")
                                                          End If
                                                      Loop
                                                  End Using
                                              Catch
                                              End Try
                                          End Sub) With {.IsBackground = True}
        Tarefa.Start()
        ' The listener is returned so the caller can Stop it in its Finally.
        Return Servidor
    End Function

    ' The NFC-e of the seed's credit customer sent to its e-mail from the NFC-e management window
    ' (E-mail), with ADMIN's mail account.
    Private Shared Sub Enviar(Logon As Form)
        Programa.Principal().Show()
        ' ADMIN's sender address, mail server and port point to Correio's listener on 2525, and
        ' Finally sets them back to NULL.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET DS_EMAIL = 'loja@localhost', DS_SMTP = 'localhost', NR_PORTA = 2525 WHERE CD_CODUSUARIO = 1")
        ' Customer 6 gets the recipient address. It is the customer that the inserted sale names
        ' as CD_CLIENTE.
        VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DS_EMAIL = 'cliente@localhost' WHERE CD_ENTIDADE = 6")
        ' A sale row with receipt number 77 and an access key gives the management window
        ' something to list in the searched range. CD_PDV 990002 is removed in Finally.
        VendaTests.Banco().Execute("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_IMPRESSORA, CD_EMPRESA, CD_FILIAL, NR_CUPOM_FISCAL, DT_LANCAMENTO, CD_CLIENTE, NR_CHAVE_NFE) VALUES (990002, 1, 1, 1, 77, '2024-03-05', 6, '35240300000000000000650010000000771000000770')")
        ' The listener starts before the window sends, on the port matching NR_PORTA above.
        Dim Servidor = Correio(2525)
        Try
            Dim Notas = Janela("frm_NFCe_Gerenciamento")
            ' The window is opened with Show rather than CentraMDIFilho, so the rights check is
            ' not involved.
            Notas.Show()
            ' The range is typed day first and must contain the inserted sale's launch date for
            ' the search to list the sale.
            Digitar(Notas, "txt_DtInicial", "01/03/2024")
            Digitar(Notas, "txt_DtFinal", "31/03/2024")
            CType(Notas.Controls.Find("btn_Pesquisar", True).Single(), Button).PerformClick()
            ' Armed before btn_Email, whose click shows frm_Email modally. The action notes what
            ' the window filled in and clicks its send button.
            NaJanela("frm_Email", Sub(Email)
                                      Programa.Anotar(String.Format("Para {0} de {1}: {2}", Texto(Email, "txt_Destinatario"), Texto(Email, "txt_Rementente"), Texto(Email, "txt_Assunto")))
                                      CType(Email.Controls.Find("btn_Enviar", True).Single(), Button).PerformClick()
                                  End Sub)
            CType(Notas.Controls.Find("btn_Email", True).Single(), Button).PerformClick()
            ' X_ENVIADO_SUCESSO records the outcome of the send, which the fact expects as 1.
            VendaTests.AnotarLinhas("Enviado: ", "SELECT DS_EMAIL_DESTINATARIO, DS_EMAIL_REMETENTE, DS_ASSUNTO, X_ENVIADO_SUCESSO FROM DBO.TBL_EMAIL_ENVIADO")
        Finally
            ' Stopping the listener also ends the server thread if the send never connected.
            Servidor.Stop()
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = 990002")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_EMAIL_ENVIADO")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_USUARIOS SET DS_EMAIL = NULL, DS_SMTP = NULL, NR_PORTA = NULL WHERE CD_CODUSUARIO = 1")
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET DS_EMAIL = NULL WHERE CD_ENTIDADE = 6")
        End Try
    End Sub

    ' The window fills in the customer's address, the user's and the receipt's subject; the message
    ' reaches the server and the send is recorded as successful.
    <Fact>
    Public Sub Email_EnviaONFCeAoClienteEGuardaOHistorico()
        Dim Textos = Programa.Executar(AddressOf Enviar)
        ' Assert.True takes the joined notes as its message, so every note is printed when an
        ' error is found.
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: ")), String.Join(vbLf, Textos))
        Assert.Contains("Para cliente@localhost de loja@localhost: Arquivo Cupom Fiscal Nr.: 77", Textos)
        ' The MAIL, RCPT and Subject notes follow the SMTP exchange in order: envelope sender,
        ' recipient, then the body's header.
        Assert.Equal({"SMTP MAIL FROM:<loja@localhost>", "SMTP RCPT TO:<cliente@localhost>", "SMTP Subject: Arquivo Cupom Fiscal Nr.: 77"}, Textos.Where(Function(t) t.StartsWith("SMTP ")))
        Assert.Contains("E-mail Enviado com Sucesso!", Textos)
        Assert.Equal({"Enviado: DS_EMAIL_DESTINATARIO cliente@localhost, DS_EMAIL_REMETENTE loja@localhost, DS_ASSUNTO Arquivo Cupom Fiscal Nr.: 77, X_ENVIADO_SUCESSO 1,00"}, Textos.Where(Function(t) t.StartsWith("Enviado: ")))
    End Sub

End Class

''' <summary>
''' The instalments of a sale (frm_Financeiro_Forma_Pagamento_Parcelas), which the customers' credit
''' sales use; a class of its own, as a start of the program after a sale is a process of its own.
''' </summary>
Public Class ParcelasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    ' A sale of 20,00 at the seed's till paid with the payment form sold in instalments: its
    ' instalments window (the payment panel's button) generates them from the form's 30 and 60
    ' days, and the sale closes with them.
    Private Shared Sub Parcelar(Logon As Form)
        ' Scenario for Parcelas_GeradasPelaFormaDePagamentoNaVenda: one item sold, the instalments
        ' generated from the payment form, the sale paid, and its rows read back and deleted.
        Dim Principal = Programa.Principal()
        Principal.Show()
        Dim Codigo = CType(VendaTests.Membro(Principal, "txt_Codigo_Barra"), TextBox)
        ' Quantity is set before the barcode is entered, as a cashier types it first.
        CType(VendaTests.Membro(Principal, "txt_NrQuantidade"), TextBox).Text = "2"
        Codigo.Text = "7891234567895"
        ' txt_Codigo_Barra_KeyPress is the main window's private handler. Invoking it with Enter
        ' as the typed character enters the barcode as the Enter key would.
        GetType(prj_PDV.frm_Principal).GetMethod("txt_Codigo_Barra_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Principal, {Codigo, New KeyPressEventArgs(ChrW(Keys.Enter))})
        ' st_PDV shows the current sale's code, which is kept to filter and delete this sale's
        ' rows.
        Dim Cupom As String = VendaTests.Membro(Principal, "st_PDV").Text
        ' F5 is sent to the main window through VendaTests.Tecla before the payment-form combo is
        ' used.
        VendaTests.Tecla(Principal, New KeyEventArgs(Keys.F5))
        Dim Formas = CType(VendaTests.Membro(Principal, "cmb_FormaPagamento"), ComboBox)
        ' Picks the payment form whose text begins "3 - ". FindIndex gives -1 when none matches,
        ' and SelectedIndex -1 then leaves no form selected.
        Formas.SelectedIndex = Formas.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(i).StartsWith("3 - "))
        ' Armed before the instalments button. Inside, btn_GerarParcelas generates the
        ' instalments, and the grid rows are noted before the window closes.
        ClientesTests.NaJanela("frm_Financeiro_Forma_Pagamento_Parcelas", Sub(Parcelas)
                                                                ClientesTests.Menu(Parcelas, "btn_GerarParcelas")
                                                                For Each Linha As DataGridViewRow In CType(Parcelas.Controls.Find("dgv_Detalhamento", True).Single(), DataGridView).Rows
                                                                    Programa.Anotar(String.Format("Na lista: {0}, {1:dd/MM/yyyy}, {2:0.00}", Linha.Cells("NR_PARCELA").Value, Linha.Cells("DT_VENCIMENTO").Value, Linha.Cells("VL_PARCELA").Value))
                                                                Next
                                                            End Sub)
        Try
            ' Opens the instalments window modally, and returns after NaJanela's action has closed
            ' it.
            CType(VendaTests.Membro(Principal, "btn_Forma_Pagamento_Parcelas"), Button).PerformClick()
            Dim Valor_Pagar = CType(VendaTests.Membro(Principal, "txt_VlPagar"), TextBox)
            Valor_Pagar.Text = "20,00"
            ' Paying the full 20,00 with Enter closes the sale with the generated instalments.
            VendaTests.Tecla(Valor_Pagar, New KeyPressEventArgs(ChrW(Keys.Enter)))
            ' The due date cast to date minus CURRENT_DATE gives whole days, so the fact can check
            ' 30 and 60 without depending on the run date.
            VendaTests.AnotarLinhas("Parcela: ", "SELECT NR_PARCELA, CAST(DT_VENCIMENTO AS date) - CURRENT_DATE AS NR_DIAS, VL_PARCELA FROM DBO.TBL_PDV_PARCELAS WHERE CD_PDV = " & Cupom & " ORDER BY NR_PARCELA")
            VendaTests.AnotarLinhas("Cupom: ", "SELECT CD_STATUS FROM DBO.TBL_PDV WHERE CD_PDV = " & Cupom)
        Finally
            ' The receivable titles' instalments are deleted first, found through their titles.
            ' Then each listed table is cleared in turn, ending with the sale row that the others
            ' refer to by CD_PDV.
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & Cupom & ")")
            For Each Tabela In {"TBL_FINANCEIRO_TITULOS_ARECEBER", "TBL_PDV_PARCELAS", "TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS", "TBL_PDV_ITENS", "TBL_PDV"}
                VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE CD_PDV = " & Cupom)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Fact for Parcelar. Worked case: 20,00 split over the form's 30 and 60 days gives two
    ''' instalments of 10,00, due today plus 30 and today plus 60 days.
    ''' </summary>
    <Fact>
    Public Sub Parcelas_GeradasPelaFormaDePagamentoNaVenda()
        Dim Textos = Programa.Executar(AddressOf Parcelar)
        ' Mono's ToolStripDropDown that builds its handle after the print dialog disposed itself is
        ' no error of the program (as in VendaTests).
        Assert.True(Not Textos.Any(Function(t) t.StartsWith("Erro: ") OrElse (t.StartsWith("Exceção: ") AndAlso Not t.Contains("ToolStripDropDown.OnHandleCreated"))), String.Join(vbLf, Textos))
        Assert.Contains("Aberta: Lançamento Financeiro da Forma de Pagamento", Textos)
        ' The grid's due dates are compared with Today, so the window and this assert must run on
        ' the same day.
        Assert.Equal({"Na lista: 1, " & Today.AddDays(30).ToString("dd/MM/yyyy") & ", 10,00", "Na lista: 2, " & Today.AddDays(60).ToString("dd/MM/yyyy") & ", 10,00"}, Textos.Where(Function(t) t.StartsWith("Na lista: ")))
        ' The sale row's status must read 2 after closing, and the instalments must match the
        ' grid's numbers and amounts.
        Assert.Equal({"Parcela: NR_PARCELA 1,00, NR_DIAS 30,00, VL_PARCELA 10,00", "Parcela: NR_PARCELA 2,00, NR_DIAS 60,00, VL_PARCELA 10,00", "Cupom: CD_STATUS 2,00"},
                     Textos.Where(Function(t) t.StartsWith("Parcela: ") OrElse t.StartsWith("Cupom: ")))
    End Sub

End Class
