Imports System.Reflection
Imports Xunit

''' <summary>
''' The "..." searches of the document windows behind the licence check (Programa): each opened
''' from its button as a user opens it, searched, a row chosen with Enter, the row handed back into
''' its box; the document saved, found again by its code and its names read, and what was written
''' read back from the database and deleted.
''' </summary>
Public Class PesquisasTests
    Implements IClassFixture(Of ImpressoraNoStandIn)

    Private Const Todos As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' When the search window Nome opens, its search is run (its Pesquisar button), what it lists in
    ' the column Coluna is noted, and the row holding Escolha there chosen with Enter.
    Friend Shared Sub Buscar(Nome As String, Coluna As String, Escolha As String)
        ClientesTests.NaJanela(Nome, Sub(Pesquisa)
                                         Dim Botao = Pesquisa.GetType().GetProperty("btn_Pesquisar", Todos)?.GetValue(Pesquisa)
                                         If TypeOf Botao Is ToolStripItem Then CType(Botao, ToolStripItem).PerformClick() Else CType(Botao, Button)?.PerformClick()
                                         Dim Grade = CType(Pesquisa.Controls.Find("dgv_Pesquisa", True).Single(), DataGridView)
                                         Dim Linhas = Grade.Rows.Cast(Of DataGridViewRow).ToList()
                                         Programa.Anotar(Nome & ": " & String.Join(", ", Linhas.Select(Function(l) l.Cells(Coluna).Value)))
                                         Dim Linha = Linhas.FirstOrDefault(Function(l) CStr(l.Cells(Coluna).Value) = Escolha)
                                         If Linha Is Nothing Then Return
                                         Grade.CurrentCell = Linha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                         GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {New KeyEventArgs(Keys.Return)})
                                     End Sub)
    End Sub

    ' A box entered (its GotFocus keeps the text the window compares on leaving), typed into and left.
    Private Shared Sub Digitar(Janela As Form, Nome As String, Texto As String)
        GetType(Control).GetMethod("OnGotFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Janela.Controls.Find(Nome, True).Single(), {EventArgs.Empty})
        ClientesTests.Digitar(Janela, Nome, Texto)
    End Sub

    ' A button of the window clicked (a plain button, or an item of its tool strip), or the search
    ' key (the user's Cd_Campo_Pesq) pressed in a box; its tab brought up first as the user brings
    ' it up.
    Private Shared Sub Clicar(Janela As Form, Nome As String)
        Dim Achados = Janela.Controls.Find(Nome, True)
        If Achados.Length = 0 Then
            Dim Item = CType(Janela.GetType().GetField("_" & Nome, Todos).GetValue(Janela), ToolStripItem)
            Mostrar(Item.Owner)
            Item.PerformClick()
            Return
        End If
        Mostrar(Achados(0))
        If TypeOf Achados(0) Is TextBox Then
            Dim Tecla = CType(CInt(GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("Cd_Campo_Pesq").GetValue(Nothing)), Keys)
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Achados(0), {New KeyEventArgs(Tecla)})
            Return
        End If
        ' Raised as its click (a dialog disposed under Mono leaves its owner disabled: Procedures.Centra_Pesquisa_Sem_Maximizar).
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Achados(0), {EventArgs.Empty})
    End Sub

    Private Shared Sub Mostrar(Controle As Control)
        Dim Pai = Controle
        Do While Pai IsNot Nothing
            If TypeOf Pai Is TabPage Then CType(Pai.Parent, TabControl).SelectedTab = CType(Pai, TabPage)
            Pai = Pai.Parent
        Loop
    End Sub

    Private Shared Function Textos(Janela As Form, ParamArray Nomes As String()) As String
        Return String.Join(" | ", Nomes.Select(Function(n) ClientesTests.Texto(Janela, n)))
    End Function

    ' A document's window (Menu of the main window): a new one for the seed's NF-e customer (20)
    ' typed in its boxes Campos, the searches Buscas run from their buttons, saved, found again by its
    ' code; the labels Nomes are noted before saving and after reopening, and Reaberto run on it.
    ' Its row is read (Colunas of Tabela by Chave) and deleted.
    Private Shared Sub Documento(Menu As String, Nome As String, Campos As String()(), Buscas As String()(), Nomes As String(), Tabela As String, Chave As String, Colunas As String,
                                 Optional Reaberto As Action(Of Form) = Nothing)
        Dim Principal = Programa.Principal()
        Principal.Show()
        Dim Codigo = ""
        ClientesTests.NaJanela(Nome, Sub(Janela)
                                         ClientesTests.Tecla(Janela, "Cd_Novo")
                                         For Each Campo In Campos
                                             Digitar(Janela, Campo(0), Campo(1))
                                         Next
                                         For Each Busca In Buscas
                                             Buscar(Busca(1), Busca(2), Busca(3))
                                             Clicar(Janela, Busca(0))
                                         Next
                                         Programa.Anotar("Escolhido: " & Textos(Janela, Nomes))
                                         ClientesTests.Tecla(Janela, "Cd_Salvar")
                                         Codigo = ClientesTests.Texto(Janela, "lbl_Cod")
                                         ClientesTests.Tecla(Janela, "Cd_Cancelar")
                                         For Each Rotulo In Nomes
                                             Janela.Controls.Find(Rotulo, True).Single().Text = ""
                                         Next
                                         Janela.Controls.Find("txt_Codigo", True).Single().Text = ""
                                         Digitar(Janela, "txt_Codigo", Codigo)
                                         Programa.Anotar("Código: " & ClientesTests.Texto(Janela, "lbl_Cod"))
                                         Programa.Anotar("Reaberto: " & Textos(Janela, Nomes))
                                         If Reaberto IsNot Nothing Then Reaberto(Janela)
                                         ClientesTests.Fechar(Janela)
                                     End Sub)
        ClientesTests.Menu(Principal, Menu)
        If Not IsNumeric(Codigo) Then Return
        VendaTests.AnotarLinhas("Gravado: ", "SELECT " & Colunas & " FROM DBO." & Tabela & " WHERE " & Chave & " = " & Codigo)
        VendaTests.Banco().Execute("DELETE FROM DBO." & Tabela & " WHERE " & Chave & " = " & Codigo)
    End Sub

    Private Shared Sub Orcar(Logon As Form)
        Documento("mnu_Cadastros_Orcamentos", "frm_Orcamentos", {({"txt_Cliente", "20"}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_PrEntrega", "1"})},
                  {({"btn_Obra", "frm_PesqPadrao", "DS_NOME", "OBRA CENTRO"}), ({"btn_Veiculo", "frm_PesqTransportador_Veiculos", "DS_VEICULO", "UTILITARIO"}),
                   ({"btn_Indicador_Venda", "frm_PesqEntidades", "DS_ENTIDADE", "VENDEDOR PADRAO"}), ({"btn_Frete", "frm_PesqPadrao", "DS_NOME", "POR CONTA DO DESTINATÁRIO"}),
                   ({"btn_Tipo_Orcamento", "frm_PesqPadrao", "DS_NOME", "ORCAMENTO DE VENDA"})},
                  {"lbl_Obra", "lbl_Veiculo", "lbl_Vendedor_Indicador_Venda", "lbl_Frete", "lbl_Tipo_Orcamento"},
                  "TBL_ORCAMENTOS", "CD_ORCAMENTO", "CD_OBRA, CD_VEICULO, CD_VENDEDOR_INDICADOR, CD_FRETE, CD_TIPO_ORCAMENTO")
    End Sub

    ' The quote's works site, vehicle, sales indicator (sellers only), freight and quote type are
    ' chosen in their searches, saved, and shown with their names when the quote is found again.
    <Fact>
    Public Sub Orcamento_BuscasDevolvemECodigosReabremComONome()
        Dim Textos = Programa.Executar(AddressOf Orcar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqEntidades: VENDEDOR PADRAO", Textos)
        Dim Nomes = "OBRA CENTRO | UTILITARIO | VENDEDOR PADRAO | POR CONTA DO DESTINATÁRIO | ORCAMENTO DE VENDA"
        Assert.Contains("Escolhido: " & Nomes, Textos)
        Assert.Contains("Reaberto: " & Nomes, Textos)
        Assert.Contains("Gravado: CD_OBRA 1,00, CD_VEICULO 2,00, CD_VENDEDOR_INDICADOR 3,00, CD_FRETE 1,00, CD_TIPO_ORCAMENTO 1,00", Textos)
    End Sub

    Private Shared Sub Ordenar(Logon As Form)
        Documento("mnu_Cadastros_DAV_OS", "frm_Ordem_Servico", {({"txt_Cliente", "20"}), ({"txt_Cliente_Digitado", ""}), ({"txt_Vendedor", "3"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"})},
                  {({"btn_Tipo_Atendimento", "frm_PesqPadrao", "DS_NOME", "BALCAO"}), ({"btn_Modelo", "frm_PesqPadrao", "DS_NOME", "MODELO PADRAO"}),
                   ({"btn_Obra", "frm_PesqPadrao", "DS_NOME", "OBRA CENTRO"}), ({"btn_Veiculo", "frm_PesqTransportador_Veiculos", "DS_VEICULO", "UTILITARIO"}),
                   ({"btn_Indicador_Venda", "frm_PesqEntidades", "DS_ENTIDADE", "VENDEDOR PADRAO"})},
                  {"lbl_Tipo_Atendimento", "lbl_Modelo", "lbl_Obra", "lbl_Veiculo", "lbl_Vendedor_Indicador_Venda"},
                  "TBL_ORDEM_SERVICO", "CD_ORDEM", "CD_TIPO_ATENDIMENTO, CD_MODELO, CD_OBRA, CD_VEICULO, CD_VENDEDOR_INDICADOR",
                  Reaberto:=Sub(Janela) ClientesTests.Menu(Janela, "btn_Rastreamento"))
    End Sub

    ' The service order's attendance type, model, works site, vehicle and sales indicator likewise;
    ' its tracking (Rastreamento) finds no event.
    <Fact>
    Public Sub OrdemServico_BuscasDevolvemECodigosReabremComONome()
        Dim Textos = Programa.Executar(AddressOf Ordenar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqEntidades: VENDEDOR PADRAO", Textos)
        Dim Nomes = "BALCAO | MODELO PADRAO | OBRA CENTRO | UTILITARIO | VENDEDOR PADRAO"
        Assert.Contains("Escolhido: " & Nomes, Textos)
        Assert.Contains("Reaberto: " & Nomes, Textos)
        Assert.Contains("NENHUM REGISTRO LOCALIZADO!", Textos)
        Assert.Contains("Gravado: CD_TIPO_ATENDIMENTO 1,00, CD_MODELO 1,00, CD_OBRA 1,00, CD_VEICULO 2,00, CD_VENDEDOR_INDICADOR 3,00", Textos)
    End Sub

    ' The customer's boxes that the searches fill, and the labels of their names.
    Private Shared ReadOnly Caixas_Cliente As String() = {"txt_Cidade", "txt_Cidade_Entrega", "lbl_Cidade_Entrega", "txt_Cidade_Trabalho", "lbl_Cidade_Trabalho", "txt_Cidade_Trabalho_Conjuge", "lbl_Cidade_Trabalho_Conjuge",
                                                          "txt_Frete", "lbl_Frete", "txt_Vendedor_Indicador_Venda", "lbl_Vendedor_Indicador_Venda", "txt_Atividade", "lbl_Atividade"}

    ' The seed's NF-e customer (20) found in frm_Clientes and edited: its delivery, work (the search
    ' key in its box) and spouse's work cities, freight, sales indicator and federal activity chosen
    ' in their searches and saved;
    ' found again; its advances searched. The customer is then given back its seed values.
    Private Shared Sub Cadastrar(Logon As Form)
        Programa.Principal().Show()
        Dim Clientes = ClientesTests.Janela("frm_Clientes")
        ClientesTests.Abrir(Clientes)
        Try
            Digitar(Clientes, "txt_Codigo", "20")
            ClientesTests.Tecla(Clientes, "Cd_Editar")
            For Each Busca In {({"btn_Cidade_Entrega", "frm_PesqCidade", "DS_CIDADE", "SAO PAULO"}), ({"txt_Cidade_Trabalho", "frm_PesqCidade", "DS_CIDADE", "SAO PAULO"}),
                               ({"btn_Cidade_Trabalho_Conjuge", "frm_PesqCidade", "DS_CIDADE", "SAO PAULO"}), ({"btn_Frete", "frm_PesqPadrao", "DS_NOME", "POR CONTA DO DESTINATÁRIO"}),
                               ({"btn_Indicador_Venda", "frm_PesqEntidades", "DS_ENTIDADE", "VENDEDOR PADRAO"}), ({"btn_Atividade", "frm_PesqPadrao_Tres_Colunas", "DS_CAMPO_DOIS", "COMERCIO VAREJISTA DE MERCADORIAS EM GERAL"})}
                Buscar(Busca(1), Busca(2), Busca(3))
                Clicar(Clientes, Busca(0))
            Next
            Programa.Anotar("Escolhido: " & Textos(Clientes, Caixas_Cliente))
            ClientesTests.Tecla(Clientes, "Cd_Salvar")
            ClientesTests.Tecla(Clientes, "Cd_Cancelar")
            For Each Caixa In Caixas_Cliente
                Clientes.Controls.Find(Caixa, True).Single().Text = ""
            Next
            Clientes.Controls.Find("txt_Codigo", True).Single().Text = ""
            Digitar(Clientes, "txt_Codigo", "20")
            Programa.Anotar("Reaberto: " & Textos(Clientes, Caixas_Cliente))
            VendaTests.AnotarLinhas("Gravado: ", "SELECT CD_CIDADE, CD_CIDADE_ENTREGA, CD_CIDADE_TRABALHO, CD_CIDADE_TRABALHO_CONJUGE, CD_FRETE, CD_VENDEDOR_INDICADOR, CD_ATIVIDADE_FEDERAL FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = 20")
            Buscar("frm_PesqAdiantamentos_Entidade", "DS_CONTA", "")
            Clicar(Clientes, "btn_Adiantamentos")
            ClientesTests.Fechar(Clientes)
        Finally
            VendaTests.Banco().Execute("UPDATE DBO.TBL_ENTIDADES SET CD_CIDADE_ENTREGA = NULL, CD_CIDADE_TRABALHO = NULL, CD_CIDADE_TRABALHO_CONJUGE = NULL, CD_FRETE = NULL, CD_VENDEDOR_INDICADOR = NULL, CD_ATIVIDADE_FEDERAL = NULL WHERE CD_ENTIDADE = 20")
        End Try
    End Sub

    ' Each search hands its row back into its own box (the spouse's work city no longer into the
    ' customer's city, the work city's key no longer into the delivery city), the indicator lists
    ' sellers only, and the customer reopens with them.
    <Fact>
    Public Sub Cliente_BuscasDevolvemNasSuasCaixas()
        Dim Textos = Programa.Executar(AddressOf Cadastrar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqEntidades: VENDEDOR PADRAO", Textos)
        Dim Caixas = "3550308 | 3550308 | SAO PAULO / SP | 3550308 | SAO PAULO / SP | 3550308 | SAO PAULO / SP | 1 | POR CONTA DO DESTINATÁRIO | 3 | VENDEDOR PADRAO | 1 | COMERCIO VAREJISTA DE MERCADORIAS EM GERAL"
        Assert.Contains("Escolhido: " & Caixas, Textos)
        Assert.Contains("Reaberto: " & Caixas.Replace(" / SP", ""), Textos)
        Assert.Contains("Gravado: CD_CIDADE 3550308,00, CD_CIDADE_ENTREGA 3550308,00, CD_CIDADE_TRABALHO 3550308,00, CD_CIDADE_TRABALHO_CONJUGE 3550308,00, CD_FRETE 1,00, CD_VENDEDOR_INDICADOR 3,00, CD_ATIVIDADE_FEDERAL 1,00", Textos)
        ' The customer has no advance: its search lists none.
        Assert.Contains("Aberta: Pesquisa Adiantamentos da Entidade", Textos)
        Assert.Contains("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", Textos)
    End Sub

    ' The credit analysis of the seed's NF-e customer (frm_Clientes, Detalhamento > Análise de
    ' Crédito): a bank account added, its bank chosen in the banks' search and its number typed with
    ' its check digit after a dash; the accounts' list read, and the account deleted.
    Private Shared Sub Analisar(Logon As Form)
        Programa.Principal().Show()
        Dim Clientes = ClientesTests.Janela("frm_Clientes")
        ClientesTests.Abrir(Clientes)
        Digitar(Clientes, "txt_Codigo", "20")
        ClientesTests.NaJanela("frm_Analise_Credito", Sub(Analise)
                                                          ClientesTests.Tecla(Analise, "Cd_Editar")
                                                          Clicar(Analise, "btn_Novo_Conta")
                                                          Buscar("frm_PesqFinanceiro_Conta_Corrente_Bacen", "DS_BANCO", "BANCO DO BRASIL S.A.")
                                                          Clicar(Analise, "btn_Bacen")
                                                          Programa.Anotar("Banco: " & Textos(Analise, "txt_Bacen", "lbl_Bacen"))
                                                          Digitar(Analise, "txt_Agencia_Conta", "1234")
                                                          Digitar(Analise, "txt_Conta", "56789-0")
                                                          Digitar(Analise, "txt_DtAbertura_Conta", "01/02/2015")
                                                          Clicar(Analise, "btn_Salvar_Conta")
                                                          For Each Linha As DataGridViewRow In CType(Analise.Controls.Find("dgv_Contas", True).Single(), DataGridView).Rows
                                                              Programa.Anotar(String.Format("Conta: {0} {1} {2}", Linha.Cells("DS_BACEN").Value, Linha.Cells("NR_AGENCIA").Value, Linha.Cells("NR_CONTA").Value))
                                                          Next
                                                      End Sub)
        ClientesTests.Menu(Clientes, "btn_AnaliseDeCredito")
        VendaTests.AnotarLinhas("Gravada: ", "SELECT CD_BACEN, NR_AGENCIA, NR_CONTA FROM DBO.TBL_ANALISE_CREDITO_CONTAS WHERE CD_ENTIDADE = 20")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO_CONTAS WHERE CD_ENTIDADE = 20")
        VendaTests.Banco().Execute("DELETE FROM DBO.TBL_ANALISE_CREDITO WHERE CD_ENTIDADE = 20")
        ClientesTests.Fechar(Clientes)
    End Sub

    ' The bank is handed back with its number and name, and the account number keeps its dash.
    <Fact>
    Public Sub AnaliseCredito_BancoDaBuscaEContaComTraco()
        Dim Textos = Programa.Executar(AddressOf Analisar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqFinanceiro_Conta_Corrente_Bacen: BANCO DO BRASIL S.A., CAIXA ECONOMICA FEDERAL, BANCO BRADESCO S.A.", Textos)
        Assert.Contains("Banco: 1 | 001 - BANCO DO BRASIL S.A.", Textos)
        Assert.Contains("Conta: BANCO DO BRASIL S.A. 1234 56789-0", Textos)
        Assert.Contains("Gravada: CD_BACEN 1,00, NR_AGENCIA 1234, NR_CONTA 56789-0", Textos)
    End Sub

    ' The print settings a print asks for answered (graphic layout, on screen) once their Load is over.
    Private Shared Function Imprimir() As Timer
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     Dim Impressao = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frm_Configuracoes_Impressao" AndAlso f.Visible)
                                     If Impressao Is Nothing OrElse New Diagnostics.StackTrace().GetFrames().Any(Function(q) q.GetMethod().Name = "frm_Configuracoes_Impressao_Load") Then Return
                                     Relogio.Stop()
                                     CType(Impressao.Controls.Find("X_Grafica", True).Single(), RadioButton).Checked = True
                                     CType(Impressao.Controls.Find("X_Video", True).Single(), RadioButton).Checked = True
                                     CType(Impressao.Controls.Find("btn_Imprimir", True).Single(), Button).PerformClick()
                                 End Sub
        Relogio.Start()
        Return Relogio
    End Function

    ' The receivables window: the current-account search of its filter; the seed's first title settled in full (as RecebimentosTests settles it), then listed
    ' among the settled ones, ticked, and its receipt printed (Imprimir > Recibos). The settlement,
    ' its accounting entry and the receipt are read and deleted.
    Private Shared Sub Receber(Logon As Form)
        Programa.Principal().Show()
        Dim Titulos = ClientesTests.Janela("frm_Financeiro_Baixa_Titulos")
        ClientesTests.Abrir(Titulos)
        Application.DoEvents()
        Try
            Buscar("frm_PesqFinanceiro_Conta_Corrente", "DS_CONTA_CORRENTE", "CAIXA")
            Clicar(Titulos, "btn_Conta_Corrente")
            Programa.Anotar("Conta: " & Textos(Titulos, "txt_Conta_Corrente", "lbl_Conta_Corrente"))
            Titulos.Controls.Find("txt_Conta_Corrente", True).Single().Text = ""
            ClientesTests.Tecla(Titulos, "Cd_Pesquisar")
            Dim Grade = CType(Titulos.Controls.Find("dgv_Contas_AReceber", True).Single(), DataGridView)
            Dim Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_LANCAMENTO").Value) = 1)
            Linha.Cells("X_BAIXAR").Value = 1
            Grade.CurrentCell = Linha.Cells("CD_LANCAMENTO")
            Using Respostas = RecebimentosTests.Responder()
                CType(Titulos.Controls.Find("nav_Bar", True).Single(), ToolStrip).Items("btn_Baixar").PerformClick()
            End Using
            CType(Titulos.Controls.Find("X_Baixados", True).Single(), RadioButton).Checked = True
            ClientesTests.Tecla(Titulos, "Cd_Pesquisar")
            Linha = Grade.Rows.Cast(Of DataGridViewRow).Single(Function(l) CInt(l.Cells("CD_LANCAMENTO").Value) = 1)
            Linha.Cells("X_BAIXAR").Value = 1
            Using Impressao = Imprimir()
                ClientesTests.Menu(Titulos, "btn_Imprimir_Recibos")
            End Using
            VendaTests.AnotarLinhas("Recibo: ", "SELECT r.CD_LANCAMENTO_CR, r.NR_PARCELA, r.CD_ITEM, r.CD_ENTIDADE, r.VL_RECIBO, r.DS_NOMINAL, r.DS_EXTENSO FROM DBO.SRE_FINANCEIRO_RECIBO r " &
                                              "JOIN DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS b ON b.CD_ID = r.CD_ID_BAIXA AND b.CD_ITEM = r.CD_ITEM WHERE r.CD_LANCAMENTO_CR = 1")
        Finally
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_RECIBO WHERE CD_LANCAMENTO_CR = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = 1")
            VendaTests.Banco().Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 6 AND CD_LANCAMENTO = 1")
        End Try
    End Sub

    ' The current-account search lists the branch's accounts and hand the chosen one back; the
    ' settled title's receipt is written with its settlement's item and printed.
    <Fact>
    Public Sub Recebimentos_ContaCorrenteEReciboDoTituloBaixado()
        Dim Textos = Programa.Executar(AddressOf Receber)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqFinanceiro_Conta_Corrente: CAIXA, COFRE", Textos)
        Assert.Contains("Conta: 1 | CAIXA", Textos)
        Assert.Contains("Recibo: CD_LANCAMENTO_CR 1,00, NR_PARCELA 1,00, CD_ITEM 1,00, CD_ENTIDADE 6,00, VL_RECIBO 100,00, DS_NOMINAL CLIENTE A PRAZO, DS_EXTENSO  Cem  Reais", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Impresso: rpt") AndAlso t.Contains("rel_Financeiro_Recibo.lay; {SRE_FINANCEIRO_RECIBO.CD_LANCAMENTO_CR} = 1 AND {SRE_FINANCEIRO_RECIBO.NR_PARCELA} = 1 AND {SRE_FINANCEIRO_RECIBO.CD_ITEM} = 1"))
    End Sub

    ' Acao run on the window Nome once it is shown and its Load and Shown are over (posted, so that
    ' the timers keep ticking in the dialogs it opens); Acao closes it.
    Private Shared Sub Quando(Nome As String, Acao As Action(Of Form))
        Dim Relogio As New Timer With {.Interval = 200}
        AddHandler Relogio.Tick, Sub()
                                     Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(j) j.Name = Nome AndAlso j.Visible)
                                     If f Is Nothing OrElse New Diagnostics.StackTrace().GetFrames().Any(Function(q) {Nome & "_Load", Nome & "_Shown"}.Contains(q.GetMethod().Name)) Then Return
                                     Relogio.Dispose()
                                     f.BeginInvoke(New MethodInvoker(Sub() Acao(f)))
                                 End Sub
        Relogio.Start()
    End Sub

    ' A box of the note typed into and Enter pressed on it, as its user fills it.
    Private Shared Sub Entrar(Janela As Form, Nome As String, Texto As String)
        Dim Caixa = Janela.Controls.Find(Nome, True).Single()
        Caixa.Focus()
        Caixa.Text = Texto
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Caixa, {New KeyEventArgs(Keys.Enter)})
        Application.DoEvents()
    End Sub

    ' A note (Cadastros, Emissão de NF-e) of a company of type 3 for the seed's NF-e customer, with
    ' the seed's carrier and its vehicle chosen in the vehicles' search, its SPED message in the
    ' messages' search, and one item of the seed's
    ' product (ST margin 40 %); its ICMS TRR message asked for, the note shown (Visualizar NF), found
    ' again; the item's figures read, and the note deleted.
    Private Const Mensagem As String = "DOCUMENTO EMITIDO POR ME OU EPP OPTANTE PELO SIMPLES NACIONAL"

    Private Shared Sub Faturar(Logon As Form)
        Dim Banco = VendaTests.Banco()
        Banco.Execute("UPDATE DBO.TBL_EMPRESAS SET NR_TIPO_EMPRESA = '3' WHERE CD_EMPRESA = 1")
        Banco.Execute("UPDATE DBO.TBL_MATERIAIS SET NR_MARGEM_SITUACAO_TRIBUTARIA = 40 WHERE CD_MATERIAL = 1")
        Banco.Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
        Banco.Execute("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 1, 100)")
        Dim Codigo = ""
        Dim Principal = Programa.Principal()
        Principal.Show()
        GetType(prj_PDV.frm_Principal).Assembly.GetType("prj_PDV.Variaveis").GetField("X_Configurar_Impressao").SetValue(Nothing, True)
        Try
            Quando("frm_Notas_Faturamento", Sub(Nota)
                                                                ClientesTests.Tecla(Nota, "Cd_Novo")
                                                                For Each Campo In {({"txt_Cliente", "20"}), ({"txt_Carteira", "1"}), ({"txt_FrPagto", "1"}), ({"txt_Tipo_NFe", "1"}), ({"txt_Frete", "9"}), ({"txt_SerieNF", "1"}), ({"txt_Transportador", "51"})}
                                                                    Entrar(Nota, Campo(0), Campo(1))
                                                                Next
                                                                Buscar("frm_PesqTransportador_Veiculos", "DS_VEICULO", "CAMINHAO BAU")
                                                                Clicar(Nota, "btn_Veiculo")
                                                                Buscar("frm_PesqPadrao", "DS_NOME", Mensagem)
                                                                Clicar(Nota, "btn_OBSSped")
                                                                ClientesTests.Tecla(Nota, "Cd_Salvar")
                                                                Codigo = ClientesTests.Texto(Nota, "lbl_Cod")
                                                                Quando("frm_Notas_Faturamento_Itens", Sub(Itens)
                                                                                                         ClientesTests.Tecla(Itens, "Cd_Novo")
                                                                                                         For Each Campo In {({"txt_Produto", "1"}), ({"txt_Vendedor", "3"}), ({"txt_NrQuantidade", "2"}), ({"txt_VlUnitario", "10,00"}), ({"txt_CME", "20"}), ({"txt_Aliquota_ICMS", "18,00"})}
                                                                                                             Entrar(Itens, Campo(0), Campo(1))
                                                                                                         Next
                                                                                                         ClientesTests.Tecla(Itens, "Cd_Salvar")
                                                                                                         Itens.Close()
                                                                                                         If Not Itens.IsDisposed AndAlso Itens.Visible Then Itens.Dispose()
                                                                                                     End Sub)
                                                                Clicar(Nota, "btn_Detalhamento_Itens")
                                                                VendaTests.AnotarLinhas("Item: ", "SELECT CD_CME, VL_TOTAL, AL_ICMS, VL_BASE_ICMS, VL_ICMS, VL_IPI FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Val(Codigo))
                                                                Nota.Controls.Find("txt_OBS", True).Single().Text = ""
                                                                Clicar(Nota, "btn_Mensagem_ICMS_TRR")
                                                                Programa.Anotar("Observação: " & ClientesTests.Texto(Nota, "txt_OBS"))
                                                                Using Impressao = Imprimir()
                                                                    Clicar(Nota, "btn_VisualizarNF")
                                                                End Using
                                                                Nota.Close()
                                                                If Not Nota.IsDisposed AndAlso Nota.Visible Then Nota.Dispose()
                                                            End Sub)
            ClientesTests.Menu(Principal, "mnu_Cadastros_NFe")
            Quando("frm_Notas_Faturamento", Sub(Nota)
                                                Entrar(Nota, "txt_Codigo", Codigo)
                                                Nota.Controls.Find("txt_Cliente", True).Single().Focus()
                                                Application.DoEvents()
                                                Programa.Anotar("Reaberta: " & Textos(Nota, "txt_Transportador", "txt_Veiculo", "lbl_Veiculo", "txt_OBSSped", "lbl_OBSSped"))
                                                Nota.Close()
                                                If Not Nota.IsDisposed AndAlso Nota.Visible Then Nota.Dispose()
                                            End Sub)
            ClientesTests.Menu(Principal, "mnu_Cadastros_NFe")
        Finally
            Banco.Execute("UPDATE DBO.TBL_EMPRESAS SET NR_TIPO_EMPRESA = '1' WHERE CD_EMPRESA = 1")
            Banco.Execute("UPDATE DBO.TBL_MATERIAIS SET NR_MARGEM_SITUACAO_TRIBUTARIA = NULL WHERE CD_MATERIAL = 1")
            Banco.Execute("DELETE FROM DBO.TBL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1 AND CD_MATERIAL = 1")
            If IsNumeric(Codigo) Then
                Banco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo)
                Banco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Codigo)
            End If
        End Try
    End Sub

    ' The vehicles' search lists only the note's carrier's vehicles and the note reopens with its
    ' vehicle's and SPED message's names; the TRR message gives the ST base (the ICMS base raised by the margin, IPI
    ' outside the ICMS base and inside the ST base) and the ST (its rate less the item's ICMS); the
    ' note's layout is shown.
    <Fact>
    Public Sub Nota_VeiculoDoTransportadorMensagemTrrEVisualizacao()
        Dim Textos = Programa.Executar(AddressOf Faturar)
        Assert.DoesNotContain(Textos, Function(t) t.StartsWith("Erro: ") OrElse t.StartsWith("Exceção: "))
        Assert.Contains("frm_PesqTransportador_Veiculos: CAMINHAO BAU", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("frm_PesqPadrao: ") AndAlso t.Contains(Mensagem))
        Assert.Contains("Reaberta: 51 | 1 | CAMINHAO BAU | 1 | " & Mensagem, Textos)
        ' 2 x 10,00 at 18 % ICMS: ST base 20,00 x 1,40 = 28,00; ST 28,00 x 18 % - 3,60 = 1,44.
        Assert.Contains("Item: CD_CME 20,00, VL_TOTAL 20,00, AL_ICMS 18,00, VL_BASE_ICMS 20,00, VL_ICMS 3,60, VL_IPI 0,00", Textos)
        Assert.Contains("Observação: Valor Base Icms Substituição: 28,00 Valor Icms Substituição: 1,44", Textos)
        Assert.Contains(Textos, Function(t) t.StartsWith("Impresso: rpt") AndAlso t.Contains("rel_NotaFaturamento.lay; {SRE_NOTAS_FATURAMENTO.CD_LANCAMENTO} = "))
    End Sub

End Class
