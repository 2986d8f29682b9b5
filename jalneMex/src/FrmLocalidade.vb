Imports nMivorio.TabOrder
Imports Mivorio.Empresarial.Dominio.Entidades.Cidasc
Imports Mivorio.Empresarial.Servico.Cidasc
Imports System.ComponentModel
Public Class FrmLocalidade

#Region "Atributos"

    Private apiCidasc As ApiCidasc
    Dim ds As New DataSet("Localidades")

#End Region

#Region "Construtores"

    Public Sub New()

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.WindowState = FormWindowState.Maximized
        Me.AutoScroll = True

        ' Lets the form receive key events before the focused control.
        Me.KeyPreview = True

        Dim tab_Desenho As TabOrderManager = New TabOrderManager(Me)

        ' Company and branch codes are read once here, so they must be set before the form is
        ' created.
        apiCidasc = New ApiCidasc(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)

        ' A failure to set the tab order is reported, but construction still completes.
        Try
            tab_Desenho.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
        Catch ex As System.Exception
            Procedures.Trata_Erros($"{ex.Message}{vbNewLine}Natureza Do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name)
        End Try

    End Sub

#End Region

#Region "Métodos"

#Region "Inicialização Rotinas"

    Private Sub CarregarIconeBotoes()
        Me.Nav_Bar.ImageList = Variaveis.img_Menus
        ' These indexes point into the shared image list, which must hold at least 12 images
        ' (index 11 is used).
        Me.btn_Pesquisar.Image = Variaveis.img_Menus.Images(3)
        Me.btn_Ajuda.Image = Variaveis.img_Menus.Images(7)
        Me.btn_MultiSelecao.Image = Variaveis.img_Menus.Images(11)
        Me.btn_Informacao.Image = Variaveis.img_Menus.Images(8)

        Me.btn_Sair.Image = Variaveis.img_Menus.Images(9)
    End Sub

    Public Sub ChamarFormularioPesquisaCidades()
        Variaveis.frm_Nome = Me.Name
        ' Reset to 0 so the "> 0" test after the dialog closes means a city was actually picked in
        ' this call.
        Variaveis.Codigo_Pesquisado = 0


        Dim sql As New System.Text.StringBuilder



        sql.AppendLine("SELECT ")

        sql.AppendLine("	TBL_ENDERECO_ESTADOS.DS_UF,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.CD_CIDADE,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.DS_CIDADE,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.CD_RAIS")
        sql.AppendLine("  FROM TBL_EMPRESAS_FILIAIS")
        sql.AppendLine("JOIN TBL_ENTIDADES")
        sql.AppendLine("	ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_CIDADES")
        sql.AppendLine("	ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_ESTADOS")
        sql.AppendLine("	ON TBL_ENDERECO_ESTADOS.CD_ESTADO = TBL_ENDERECO_CIDADES.CD_ESTADO")

        ' The UF comes from the DropDownList, so it is one of the fixed codes or empty when
        ' nothing is selected.
        sql.AppendLine($"WHERE TBL_ENDERECO_ESTADOS.DS_UF = '{cmbUf.GetItemText(cmbUf.SelectedItem)}'")

        Dim configuracoes = New ParametrosPesquisa With {.tituloFormulario = "Pesquisa Conexão Tributário"}

        With configuracoes

            .AdicionarColunaGrid("Código Cidade", "CD_CIDADE", True, 80, True, False, DataGridViewContentAlignment.NotSet)

            .AdicionarColunaGrid("Cidade", "DS_CIDADE", False, 200, True, True, DataGridViewContentAlignment.NotSet)

            .AdicionarColunaGrid("UF", "DS_UF", False, 35, False, True, DataGridViewContentAlignment.NotSet)

            ' CD_RAIS is the column shown and used as the IBGE code.
            ' ObterCodigoIBGEMunicipioEmpresa reads the same column.
            .AdicionarColunaGrid("Código IBGE", "CD_RAIS", False, 120, False, True, DataGridViewContentAlignment.NotSet)

            .tabelaPesquisa = "TBL_EMPRESAS_FILIAIS"

            .sqlPesquisa = sql.ToString()

        End With

        Dim form As New frmPesquisaPadraoPraticagem(configuracoes)
        ' ShowDialog blocks until the search closes, so the caller reads the value that the search
        ' set.
        form.ShowDialog()
    End Sub

    Private Sub PopularCmbEstados()
        cmbUf.Items.Add("AC")
        cmbUf.Items.Add("AL")
        cmbUf.Items.Add("AP")
        cmbUf.Items.Add("AM")
        cmbUf.Items.Add("BA")
        cmbUf.Items.Add("CE")
        cmbUf.Items.Add("DF")
        cmbUf.Items.Add("ES")
        cmbUf.Items.Add("GO")
        cmbUf.Items.Add("MA")
        cmbUf.Items.Add("MT")
        cmbUf.Items.Add("MS")
        cmbUf.Items.Add("MG")
        cmbUf.Items.Add("PA")
        cmbUf.Items.Add("PB")
        cmbUf.Items.Add("PR")
        cmbUf.Items.Add("PE")
        cmbUf.Items.Add("PI")
        cmbUf.Items.Add("RJ")
        cmbUf.Items.Add("RN")
        cmbUf.Items.Add("RS")
        cmbUf.Items.Add("RO")
        cmbUf.Items.Add("RR")
        cmbUf.Items.Add("SC")
        cmbUf.Items.Add("SP")
        cmbUf.Items.Add("SE")
        cmbUf.Items.Add("TO")
    End Sub

    Private Sub Pesquisar()

        ' Nothing is passed as the CancelEventArgs. The handler never reads e, so the call does
        ' not fail on it.
        txtCodigoIbge_Validating(txtCodigoIbge, Nothing)

        Procedures.Loading_Inicia()

        Dim uf As String = cmbUf.GetItemText(cmbUf.SelectedItem)

        ' CInt throws on an empty or non-numeric code before the grid is touched. When called from
        ' CarregarFormulario, the Catch there reports it.
        Dim bs As New BindingSource(New BindingList(Of Localidade)(apiCidasc.Localidade(uf, CInt(txtCodigoIbge.Text))), Nothing)

        FiltrarCidadeGrid(bs)

        dgv_Pesquisa.DataSource = bs

        Procedures.Loading_Fim()

    End Sub

    Private Sub ConfigurarGrid()
        dgv_Pesquisa.AllowUserToAddRows = False
        dgv_Pesquisa.ReadOnly = True

        dgv_Pesquisa.Columns("nrCodigoIBGE").Width = 120
        dgv_Pesquisa.Columns("nmMunicipio").Width = 300
        dgv_Pesquisa.Columns("idLocalidade").Width = 120
        dgv_Pesquisa.Columns("nmlocalidade").Width = 250
        dgv_Pesquisa.Columns("nmlocalidade").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub

    Private Sub FiltrarCidadeGrid(source As BindingSource)
        ' The code is inserted unquoted as a number, so it must be digits only. Empty text makes
        ' the filter expression invalid.
        source.Filter = $"nrCodigoIBGE = {txtCodigoIbge.Text}"
    End Sub

#End Region

#End Region

#Region "Eventos"

    Private Sub FrmLocalidade_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Runs on Load, before Shown, so the list is filled before CarregarFormulario selects the
        ' branch's UF.
        Me.PopularCmbEstados()

    End Sub

    Private Sub btn_Cidade_Click(sender As Object, e As EventArgs) Handles btn_Cidade.Click
        Me.ChamarFormularioPesquisaCidades()

        ' Only a positive code counts as a selection. 0 means the search was closed without
        ' choosing a city.
        If Variaveis.Codigo_Pesquisado > 0 Then
            txtCodigoIbge.Text = Variaveis.Codigo_Pesquisado
            Funcoes.BuscaNomePesquisaSecundaria(txtCodigoIbge.Text, "TBL_ENDERECO_CIDADES", lbl_Cidade, txtCodigoIbge, "DS_CIDADE", "CD_CIDADE", "", True)
        End If
    End Sub

    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Me.Selecionar()
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Me.Informacao()
    End Sub

    Private Sub FrmLocalidade_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.CarregarFormulario()
    End Sub

    Private Sub CarregarFormulario()
        Try
            CarregarIconeBotoes()
            Procedures.Dicas_BarraMenu(Me, Nav_Bar)
            Procedures.Carrega_Configuracoes_Formulario(Me)
            ' IndexOf needs the exact two-letter text from PopularCmbEstados. If the branch's UF
            ' is not in the list it returns -1, which clears the selection, and later queries then
            ' use an empty UF.
            Me.cmbUf.SelectedIndex = Me.cmbUf.Items.IndexOf(ObterEstadoEmpresa())
            Me.txtCodigoIbge.Text = Me.ObterCodigoIBGEMunicipioEmpresa()
            ' The UF and code must be set before this call, because Pesquisar reads both controls.
            Me.Pesquisar()
            ' This runs after Pesquisar because the columns named here are generated from the
            ' Localidade properties only once the DataSource is set. A name that does not match
            ' gives Nothing and throws.
            Me.ConfigurarGrid()

            Funcoes.BuscaNomePesquisaSecundaria(txtCodigoIbge.Text, "TBL_ENDERECO_CIDADES", lbl_Cidade, txtCodigoIbge, "DS_CIDADE", "CD_CIDADE", "", True)

        Catch ex As Exception
            Procedures.Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the UF of the current company and branch. It must match an entry of cmbUf exactly to
    ''' be selected.
    ''' </summary>
    Private Function ObterEstadoEmpresa() As String
        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT ")
        sql.AppendLine("	TBL_ENDERECO_ESTADOS.DS_UF")
        sql.AppendLine("  FROM TBL_EMPRESAS_FILIAIS")
        sql.AppendLine("JOIN TBL_ENTIDADES")
        sql.AppendLine("	ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_CIDADES")
        sql.AppendLine("	ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_ESTADOS")
        sql.AppendLine("	ON TBL_ENDERECO_ESTADOS.CD_ESTADO = TBL_ENDERECO_CIDADES.CD_ESTADO")

        sql.AppendLine($"WHERE TBL_EMPRESAS_FILIAIS.CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        sql.AppendLine($"	AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {Variaveis.Codigo_Filial}")

        Return New Mivorio.Empresarial.Repositorio.RepositorioBase().BuscarPorQuery(Of String)(sql.ToString())
    End Function

    ''' <summary>
    ''' Uses the same company and branch filter as ObterEstadoEmpresa, so the default UF and code
    ''' describe the same city.
    ''' </summary>
    Private Function ObterCodigoIBGEMunicipioEmpresa() As String
        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT ")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.CD_RAIS")
        sql.AppendLine("  FROM TBL_EMPRESAS_FILIAIS")
        sql.AppendLine("JOIN TBL_ENTIDADES")
        sql.AppendLine("	ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_CIDADES")
        sql.AppendLine("	ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_ESTADOS")
        sql.AppendLine("	ON TBL_ENDERECO_ESTADOS.CD_ESTADO = TBL_ENDERECO_CIDADES.CD_ESTADO")

        sql.AppendLine($"WHERE TBL_EMPRESAS_FILIAIS.CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        sql.AppendLine($"	AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {Variaveis.Codigo_Filial}")

        Return New Mivorio.Empresarial.Repositorio.RepositorioBase().BuscarPorQuery(Of String)(sql.ToString())
    End Function


    Private Sub Selecionar()

        Try

            'Se Não Existir Registros Então Abandona
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub

            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' The value is taken from the first grid column of the current row and returned to the
            ' caller through Variaveis.Codigo_Pesquisado.
            Variaveis.Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item(0).Value

            ' Dispose closes the form, so the status text above is only visible while this runs.
            Me.Dispose()
        Catch ex As System.Exception
            Procedures.Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name)
        End Try
    End Sub

    Private Sub Informacao()
        Dim endereco As String = "https://sigen.cidasc.sc.gov.br/LocalidadeOutrosEstados"
        Procedures.Informacao_Tabelas(Me, endereco, "")
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Me.Informacao()
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Me.Pesquisar()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

    Private Sub txtCodigoIbge_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoIbge.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txtCodigoIbge_Validating(sender As Object, e As CancelEventArgs) Handles txtCodigoIbge.Validating

        Dim sql As New System.Text.StringBuilder

        sql.AppendLine("SELECT ")
        sql.AppendLine("	TBL_ENDERECO_ESTADOS.DS_UF,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.CD_CIDADE,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.DS_CIDADE,")
        sql.AppendLine("	TBL_ENDERECO_CIDADES.CD_RAIS")
        sql.AppendLine("  FROM TBL_EMPRESAS_FILIAIS")
        sql.AppendLine("JOIN TBL_ENTIDADES")
        sql.AppendLine("	ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_CIDADES")
        sql.AppendLine("	ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE")

        sql.AppendLine("JOIN TBL_ENDERECO_ESTADOS")
        sql.AppendLine("	ON TBL_ENDERECO_ESTADOS.CD_ESTADO = TBL_ENDERECO_CIDADES.CD_ESTADO")

        sql.AppendLine($"WHERE TBL_ENDERECO_ESTADOS.DS_UF = '{cmbUf.GetItemText(cmbUf.SelectedItem)}'")

        Dim repositorio = New Mivorio.Empresarial.Repositorio.RepositorioBase()

        Try
            If Not IsNumeric(repositorio.BuscarPorQuery(Of String)(sql.ToString())) Then
                Procedures.Provider_Erro(Variaveis.ErrorProvider, txtCodigoIbge, "Campo obrigatório")
                Exit Sub
            End If

            Funcoes.BuscaNomePesquisaSecundaria(Variaveis.Codigo_Pesquisado, "TBL_ENDERECO_CIDADES", txtCodigoIbge, lbl_Cidade, "DS_CIDADE", "CD_CIDADE", "", True)
            Procedures.Provider_Erro(Variaveis.ErrorProvider, txtCodigoIbge, "")

        Catch ex As Exception
            Procedures.Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodBase.GetCurrentMethod().Name}", Me.Name)

        End Try

    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Me.Selecionar()
    End Sub

#End Region

End Class
