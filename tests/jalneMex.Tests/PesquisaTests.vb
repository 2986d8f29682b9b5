Imports System.Windows.Forms
Imports jalneMex

' jalneMex's product search window, opened as its callers open it (Centra_Pesquisa, with the screen's
' name, on which the seed's ADMIN holds a permission row), on the seed's
' product through the OLE DB stand-in.
Public Class PesquisaTests

    ' Each test's connection, status bar, error marker, seed user and the menus' images, as the
    ' ERP's main window holds them.
    Public Sub New()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open(Conexao)
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1 : Variaveis.Codigo_Filial = 1 : Variaveis.Codigo_Usuario = 1
        Variaveis.img_Menus = New ImageList
        For i = 0 To 164
            Variaveis.img_Menus.Images.Add(New Drawing.Bitmap(16, 16))
        Next
    End Sub

    ' Opening stores the user's visible grid columns (TBL_CONFIGURACOES_PESQUISAS); "PROD" typed with
    ' "contains" on the description lists the seed's PRODUTO PADRAO of branch 1, in a row tall enough
    ' for Mono to paint its text.
    <Fact>
    Public Sub PesqMateriais_GuardaColunasEListaProdutoDigitado()
        Executar("DELETE FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE DS_FORM_PESQUISA = ? AND CD_CODUSUARIO = ?", "frm_PesqMateriais", 1)
        Dim tela As New frm_PesqMateriais
        Dim produtos As New List(Of String)
        Dim altura As Integer
        Dim contagem As String = ""
        ' The window is modal: the search runs once it shows, then it is closed.
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick, Sub()
                                     If Not tela.Visible OrElse produtos.Count > 0 Then Return
                                     Campo(Of ComboBox)(tela, "cmb_Campos").SelectedIndex = 1
                                     Campo(Of ComboBox)(tela, "cmb_Metodo").SelectedIndex = 1
                                     Campo(Of TextBox)(tela, "txt_Texto").Text = "PADR"
                                     tela.GetType().GetMethod("Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, Nothing)
                                     produtos.AddRange(Campo(Of DataGridView)(tela, "dgv_Pesquisa").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("DS_MATERIAL").Value)))
                                     produtos.Add("fim")
                                     altura = Campo(Of DataGridView)(tela, "dgv_Pesquisa").Rows(0).Height
                                     contagem = Campo(Of BindingNavigator)(tela, "Nav_Bar").Items("BindingNavigatorCountItem").Text
                                     tela.Close()
                                 End Sub
        relogio.Start()
        Procedures.Centra_Pesquisa(tela, "frm_Importar_SITEF")
        relogio.Dispose()

        Assert.Equal({"PRODUTO PADRAO", "fim"}, produtos)
        Assert.Equal("of 1", contagem) ' the navigator's count label, not its placeholder
        Assert.True(altura >= 18, "Mono paints no text in a lower row: " & altura) ' the designer's 16
        Dim colunas As New ADODB.Recordset
        colunas.Open("SELECT COUNT(*) AS N FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE DS_FORM_PESQUISA = 'frm_PesqMateriais' AND CD_CODUSUARIO = 1 AND X_VISIVEL = 1", Variaveis.CnBanco)
        Assert.True(CInt(colunas.Fields("N").Value) > 0)
    End Sub

    ' The seed's ADMIN given a second company (access rows 1 and 2): a name search lists only the
    ' allowed company whose name holds the text, not every company of the access list.
    <Fact>
    Public Sub PesqEmpresa_UsuarioComDuasEmpresasBuscaPeloNome()
        Executar("INSERT INTO DBO.TBL_EMPRESAS (CD_EMPRESA, DS_EMPRESA) VALUES (2, 'OUTRA EMPRESA')")
        Executar("INSERT INTO DBO.TBL_USUARIOS_ACESSOS_EMPRESAS (CD_USUARIO, CD_EMPRESA) VALUES (1, 2)")
        Dim tela As New frm_PesqEmpresa
        Dim empresas As New List(Of String)
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick, Sub()
                                     If Not tela.Visible OrElse empresas.Count > 0 Then Return
                                     Campo(Of ComboBox)(tela, "cmb_Campos").SelectedIndex = 1
                                     Campo(Of ComboBox)(tela, "cmb_Metodo").SelectedIndex = 1
                                     Campo(Of TextBox)(tela, "txt_Texto").Text = "OUTRA"
                                     tela.GetType().GetMethod("Pesquisar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, Nothing)
                                     empresas.AddRange(Campo(Of DataGridView)(tela, "dgv_Pesquisa").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("DS_EMPRESA").Value)))
                                     empresas.Add("fim")
                                     tela.Close()
                                 End Sub
        relogio.Start()
        Try
            Variaveis.frm_Nome = "frm_Exportar_Modelo"
            Procedures.Centra_Pesquisa(tela, "frm_Empresa", False)
        Finally
            relogio.Dispose()
            Executar("DELETE FROM DBO.TBL_USUARIOS_ACESSOS_EMPRESAS WHERE CD_EMPRESA = 2")
            Executar("DELETE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = 2")
        End Try

        Assert.Equal({"OUTRA EMPRESA", "fim"}, empresas)
    End Sub

End Class
