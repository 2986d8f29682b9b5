Partial Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Analise_Credito))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.txt_VlLimite_Credito = New System.Windows.Forms.TextBox()
        Me.lab_VlLimite_Credito = New System.Windows.Forms.Label()
        Me.txt_DtFundacao = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.txt_VlFaturamento_Anual = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tab_Acessos = New System.Windows.Forms.TabControl()
        Me.tab_Socios = New System.Windows.Forms.TabPage()
        Me.dgv_Socios = New System.Windows.Forms.DataGridView()
        Me.DS_SOCIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CARGO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CPFCNPJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_COTAS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_SOCIO = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_SOCIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_SOCIEDADE_SOCIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS_SOCIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.txt_OBS_Socio = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_DtSociedade_Socio = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Cotas_Socio = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txt_Nome_Socio = New System.Windows.Forms.TextBox()
        Me.txt_CNPJ_Socio = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_Cargo_Socio = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.nav_Bar_Socios = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel11 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Socio = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salva_Socio = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox11 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDSocio = New System.Windows.Forms.ToolStripLabel()
        Me.tab_Bens = New System.Windows.Forms.TabPage()
        Me.dgv_Bens = New System.Windows.Forms.DataGridView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txt_Observacoes = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_Localidade = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_NomePropriedade = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmb_Tipo_Bem = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt_Endereco_Bem = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_Valor_Bem = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.nav_Bar_Bens = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel12 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Bem = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar_Bem = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox12 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton35 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton36 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDBem = New System.Windows.Forms.ToolStripLabel()
        Me.tab_Contas = New System.Windows.Forms.TabPage()
        Me.dgv_Contas = New System.Windows.Forms.DataGridView()
        Me.CD_BACEN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_BACEN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_GERENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_TELEFONE_CONTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_AGENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CONTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_ABERTURA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_CONTA = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_CONTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_UTILIZA_DDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txt_OBS_Conta = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmb_Utiliza_DDA = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_DtAbertura_Conta = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_Conta = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_Gerente_Conta = New System.Windows.Forms.TextBox()
        Me.txt_Agencia_Conta = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_Telefone_Conta = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.nav_Bar_Contas = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel14 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Conta = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar_Conta = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton53 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton54 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox14 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton55 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton56 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDConta = New System.Windows.Forms.ToolStripLabel()
        Me.lbl_Bacen = New System.Windows.Forms.Label()
        Me.btn_Bacen = New System.Windows.Forms.Button()
        Me.txt_Bacen = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tab_Referencias = New System.Windows.Forms.TabPage()
        Me.dgv_Referencias = New System.Windows.Forms.DataGridView()
        Me.DS_NOME_REFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_EMPRESA_REFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_TELEFONE_REFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS_REFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_REFERENCIA = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_REFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txt_OBS_Referencia = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Nome_Referencia = New System.Windows.Forms.TextBox()
        Me.txt_Telefone_Referencia = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Empresa_Referencia = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.nav_Bar_Referencias = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Referencia = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar_Referencia = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDReferencia = New System.Windows.Forms.ToolStripLabel()
        Me.tab_Consultas = New System.Windows.Forms.TabPage()
        Me.dgv_Consultas = New System.Windows.Forms.DataGridView()
        Me.DT_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_RESULTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ORGAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_CONSULTA = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmb_OrgaoConsulta = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txt_DtConsulta = New System.Windows.Forms.TextBox()
        Me.txt_OBSConsulta = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_ResultadoConsulta = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.nav_Bar_Consultas = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Consulta = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar_Consulta = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDConsulta = New System.Windows.Forms.ToolStripLabel()
        Me.tab_Historicos = New System.Windows.Forms.TabPage()
        Me.dgv_Historico_Alteracoes = New System.Windows.Forms.DataGridView()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOGIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIMITE_ANTERIOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIMITE_ATUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tab_Garantia = New System.Windows.Forms.TabPage()
        Me.dgv_Garantia = New System.Windows.Forms.DataGridView()
        Me.DS_GARANTIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_GARANTIA_TIPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_GARANTIA_OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_GARANTIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_GARANTIA = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_GARANTIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.nav_Bar_Garantia = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Novo_Garantia = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar_Garantia = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox3 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton()
        Me.lbl_IDGarantia = New System.Windows.Forms.ToolStripLabel()
        Me.cmb_Garantia_Tipo = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txt_Garantia_OBS = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_Garantia_Valor = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Garantia = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.DS_TIPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_BEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENDERECO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_NOME_PROPRIEDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOCALIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBSERVACOES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_EXCLUIR_BEM = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CD_ID_BEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.tab_Acessos.SuspendLayout()
        Me.tab_Socios.SuspendLayout()
        CType(Me.dgv_Socios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.nav_Bar_Socios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Socios.SuspendLayout()
        Me.tab_Bens.SuspendLayout()
        CType(Me.dgv_Bens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.nav_Bar_Bens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Bens.SuspendLayout()
        Me.tab_Contas.SuspendLayout()
        CType(Me.dgv_Contas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.nav_Bar_Contas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Contas.SuspendLayout()
        Me.tab_Referencias.SuspendLayout()
        CType(Me.dgv_Referencias, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.nav_Bar_Referencias, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Referencias.SuspendLayout()
        Me.tab_Consultas.SuspendLayout()
        CType(Me.dgv_Consultas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.nav_Bar_Consultas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Consultas.SuspendLayout()
        Me.tab_Historicos.SuspendLayout()
        CType(Me.dgv_Historico_Alteracoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_Garantia.SuspendLayout()
        CType(Me.dgv_Garantia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.nav_Bar_Garantia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar_Garantia.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator15, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1036, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        Me.btn_Novo.Visible = False
        '
        'btn_Editar
        '
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Excluir
        '
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        Me.separador1.Visible = False
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.Visible = False
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        '
        'separador2
        '
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Salvar
        '
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        '
        'separador3
        '
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(192, 29)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 81
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(80, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 201
        Me.Label6.Text = "Código"
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(144, 29)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 202
        Me.lbl_Cod.Text = "00000"
        '
        'txt_VlLimite_Credito
        '
        Me.txt_VlLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlLimite_Credito.Location = New System.Drawing.Point(147, 95)
        Me.txt_VlLimite_Credito.Name = "txt_VlLimite_Credito"
        Me.txt_VlLimite_Credito.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlLimite_Credito.TabIndex = 2
        Me.txt_VlLimite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlLimite_Credito
        '
        Me.lab_VlLimite_Credito.AutoSize = True
        Me.lab_VlLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlLimite_Credito.Location = New System.Drawing.Point(23, 99)
        Me.lab_VlLimite_Credito.Name = "lab_VlLimite_Credito"
        Me.lab_VlLimite_Credito.Size = New System.Drawing.Size(99, 13)
        Me.lab_VlLimite_Credito.TabIndex = 214
        Me.lab_VlLimite_Credito.Text = "Valor Limite Crédito"
        '
        'txt_DtFundacao
        '
        Me.txt_DtFundacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFundacao.Location = New System.Drawing.Point(147, 47)
        Me.txt_DtFundacao.Name = "txt_DtFundacao"
        Me.txt_DtFundacao.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFundacao.TabIndex = 0
        Me.txt_DtFundacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label74.Location = New System.Drawing.Point(42, 51)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(80, 13)
        Me.Label74.TabIndex = 212
        Me.Label74.Text = "Data Fundação"
        '
        'txt_VlFaturamento_Anual
        '
        Me.txt_VlFaturamento_Anual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFaturamento_Anual.Location = New System.Drawing.Point(147, 71)
        Me.txt_VlFaturamento_Anual.Name = "txt_VlFaturamento_Anual"
        Me.txt_VlFaturamento_Anual.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlFaturamento_Anual.TabIndex = 1
        Me.txt_VlFaturamento_Anual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.Location = New System.Drawing.Point(23, 75)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(99, 13)
        Me.Label72.TabIndex = 208
        Me.Label72.Text = "Faturamento Anual"
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Controls.Add(Me.txt_VlFaturamento_Anual)
        Me.pnl_Principal.Controls.Add(Me.txt_VlLimite_Credito)
        Me.pnl_Principal.Controls.Add(Me.lab_VlLimite_Credito)
        Me.pnl_Principal.Controls.Add(Me.txt_DtFundacao)
        Me.pnl_Principal.Controls.Add(Me.Label74)
        Me.pnl_Principal.Controls.Add(Me.lbl_Entidade)
        Me.pnl_Principal.Controls.Add(Me.Label72)
        Me.pnl_Principal.Controls.Add(Me.Label6)
        Me.pnl_Principal.Controls.Add(Me.lbl_Cod)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1036, 122)
        Me.pnl_Principal.TabIndex = 1
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1036, 22)
        Me.stb_Usuarios.TabIndex = 215
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'ed_DtCadastro
        '
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Size = New System.Drawing.Size(93, 17)
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        '
        'lbl_DtCadastro
        '
        Me.lbl_DtCadastro.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lbl_DtCadastro.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.lbl_DtCadastro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtCadastro.Name = "lbl_DtCadastro"
        Me.lbl_DtCadastro.Size = New System.Drawing.Size(130, 17)
        Me.lbl_DtCadastro.Text = "99/99/9999 00:00:00"
        Me.lbl_DtCadastro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ed_Usuario_Cadastro
        '
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Cadastro.Text = " por "
        '
        'lbl_Usuario
        '
        Me.lbl_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Usuario.Name = "lbl_Usuario"
        Me.lbl_Usuario.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuario.Text = "Usuário Cadastrou"
        '
        'ed_DtAtualizacao
        '
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Size = New System.Drawing.Size(92, 17)
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        '
        'lbl_DtAtualizacao
        '
        Me.lbl_DtAtualizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtAtualizacao.Name = "lbl_DtAtualizacao"
        Me.lbl_DtAtualizacao.Size = New System.Drawing.Size(140, 17)
        Me.lbl_DtAtualizacao.Text = "99/99/9999 00:00:0000"
        '
        'ed_Usuario_Atualizou
        '
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Atualizou.Text = " por "
        '
        'lbl_UsuarioAt
        '
        Me.lbl_UsuarioAt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAt.Name = "lbl_UsuarioAt"
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 17)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'tab_Acessos
        '
        Me.tab_Acessos.Controls.Add(Me.tab_Socios)
        Me.tab_Acessos.Controls.Add(Me.tab_Bens)
        Me.tab_Acessos.Controls.Add(Me.tab_Contas)
        Me.tab_Acessos.Controls.Add(Me.tab_Referencias)
        Me.tab_Acessos.Controls.Add(Me.tab_Consultas)
        Me.tab_Acessos.Controls.Add(Me.tab_Historicos)
        Me.tab_Acessos.Controls.Add(Me.Tab_Garantia)
        Me.tab_Acessos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Acessos.Location = New System.Drawing.Point(0, 147)
        Me.tab_Acessos.Name = "tab_Acessos"
        Me.tab_Acessos.SelectedIndex = 0
        Me.tab_Acessos.Size = New System.Drawing.Size(1036, 557)
        Me.tab_Acessos.TabIndex = 2
        '
        'tab_Socios
        '
        Me.tab_Socios.Controls.Add(Me.dgv_Socios)
        Me.tab_Socios.Controls.Add(Me.Panel5)
        Me.tab_Socios.Controls.Add(Me.nav_Bar_Socios)
        Me.tab_Socios.Location = New System.Drawing.Point(4, 22)
        Me.tab_Socios.Name = "tab_Socios"
        Me.tab_Socios.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Socios.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Socios.TabIndex = 10
        Me.tab_Socios.Text = "Sócios"
        Me.tab_Socios.UseVisualStyleBackColor = True
        '
        'dgv_Socios
        '
        Me.dgv_Socios.AllowUserToAddRows = False
        Me.dgv_Socios.AllowUserToDeleteRows = False
        Me.dgv_Socios.AllowUserToOrderColumns = True
        Me.dgv_Socios.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Socios.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Socios.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_SOCIO, Me.DS_CARGO, Me.NR_CPFCNPJ, Me.NR_COTAS, Me.BTN_EXCLUIR_SOCIO, Me.CD_ID_SOCIO, Me.DT_SOCIEDADE_SOCIO, Me.DS_OBS_SOCIO})
        Me.dgv_Socios.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Socios.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Socios.Location = New System.Drawing.Point(3, 195)
        Me.dgv_Socios.Name = "dgv_Socios"
        Me.dgv_Socios.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Socios.Size = New System.Drawing.Size(1022, 333)
        Me.dgv_Socios.TabIndex = 1
        '
        'DS_SOCIO
        '
        Me.DS_SOCIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_SOCIO.DataPropertyName = "DS_SOCIO"
        Me.DS_SOCIO.HeaderText = "Nome"
        Me.DS_SOCIO.Name = "DS_SOCIO"
        Me.DS_SOCIO.ReadOnly = True
        '
        'DS_CARGO
        '
        Me.DS_CARGO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CARGO.DataPropertyName = "DS_CARGO"
        Me.DS_CARGO.HeaderText = "Cargo"
        Me.DS_CARGO.Name = "DS_CARGO"
        Me.DS_CARGO.Width = 150
        '
        'NR_CPFCNPJ
        '
        Me.NR_CPFCNPJ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CPFCNPJ.DataPropertyName = "NR_CPFCNPJ"
        Me.NR_CPFCNPJ.HeaderText = "CPF/CNPJ"
        Me.NR_CPFCNPJ.Name = "NR_CPFCNPJ"
        Me.NR_CPFCNPJ.Width = 150
        '
        'NR_COTAS
        '
        Me.NR_COTAS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_COTAS.DataPropertyName = "NR_COTAS"
        Me.NR_COTAS.HeaderText = "Cotas"
        Me.NR_COTAS.Name = "NR_COTAS"
        '
        'BTN_EXCLUIR_SOCIO
        '
        Me.BTN_EXCLUIR_SOCIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.BTN_EXCLUIR_SOCIO.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_SOCIO.HeaderText = ""
        Me.BTN_EXCLUIR_SOCIO.Name = "BTN_EXCLUIR_SOCIO"
        Me.BTN_EXCLUIR_SOCIO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BTN_EXCLUIR_SOCIO.Width = 75
        '
        'CD_ID_SOCIO
        '
        Me.CD_ID_SOCIO.DataPropertyName = "CD_ID"
        Me.CD_ID_SOCIO.HeaderText = "CD_ID"
        Me.CD_ID_SOCIO.Name = "CD_ID_SOCIO"
        Me.CD_ID_SOCIO.Visible = False
        '
        'DT_SOCIEDADE_SOCIO
        '
        Me.DT_SOCIEDADE_SOCIO.DataPropertyName = "DT_SOCIEDADE"
        Me.DT_SOCIEDADE_SOCIO.HeaderText = "DT_SOCIEDADE"
        Me.DT_SOCIEDADE_SOCIO.Name = "DT_SOCIEDADE_SOCIO"
        Me.DT_SOCIEDADE_SOCIO.Visible = False
        '
        'DS_OBS_SOCIO
        '
        Me.DS_OBS_SOCIO.DataPropertyName = "DS_OBS"
        Me.DS_OBS_SOCIO.HeaderText = "DS_OBS"
        Me.DS_OBS_SOCIO.Name = "DS_OBS_SOCIO"
        Me.DS_OBS_SOCIO.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txt_OBS_Socio)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.txt_DtSociedade_Socio)
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Controls.Add(Me.txt_Cotas_Socio)
        Me.Panel5.Controls.Add(Me.Label25)
        Me.Panel5.Controls.Add(Me.txt_Nome_Socio)
        Me.Panel5.Controls.Add(Me.txt_CNPJ_Socio)
        Me.Panel5.Controls.Add(Me.Label26)
        Me.Panel5.Controls.Add(Me.txt_Cargo_Socio)
        Me.Panel5.Controls.Add(Me.Label27)
        Me.Panel5.Controls.Add(Me.Label28)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 28)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1022, 167)
        Me.Panel5.TabIndex = 0
        '
        'txt_OBS_Socio
        '
        Me.txt_OBS_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS_Socio.Location = New System.Drawing.Point(112, 129)
        Me.txt_OBS_Socio.Name = "txt_OBS_Socio"
        Me.txt_OBS_Socio.Size = New System.Drawing.Size(551, 21)
        Me.txt_OBS_Socio.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 250
        Me.Label2.Text = "Observações"
        '
        'txt_DtSociedade_Socio
        '
        Me.txt_DtSociedade_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtSociedade_Socio.Location = New System.Drawing.Point(112, 104)
        Me.txt_DtSociedade_Socio.Name = "txt_DtSociedade_Socio"
        Me.txt_DtSociedade_Socio.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtSociedade_Socio.TabIndex = 4
        Me.txt_DtSociedade_Socio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 248
        Me.Label1.Text = "Data Fundação"
        '
        'txt_Cotas_Socio
        '
        Me.txt_Cotas_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cotas_Socio.Location = New System.Drawing.Point(112, 80)
        Me.txt_Cotas_Socio.Name = "txt_Cotas_Socio"
        Me.txt_Cotas_Socio.Size = New System.Drawing.Size(85, 21)
        Me.txt_Cotas_Socio.TabIndex = 3
        Me.txt_Cotas_Socio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(61, 83)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(35, 13)
        Me.Label25.TabIndex = 246
        Me.Label25.Text = "Cotas"
        '
        'txt_Nome_Socio
        '
        Me.txt_Nome_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nome_Socio.Location = New System.Drawing.Point(112, 8)
        Me.txt_Nome_Socio.Name = "txt_Nome_Socio"
        Me.txt_Nome_Socio.Size = New System.Drawing.Size(279, 21)
        Me.txt_Nome_Socio.TabIndex = 0
        '
        'txt_CNPJ_Socio
        '
        Me.txt_CNPJ_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CNPJ_Socio.Location = New System.Drawing.Point(112, 56)
        Me.txt_CNPJ_Socio.Name = "txt_CNPJ_Socio"
        Me.txt_CNPJ_Socio.Size = New System.Drawing.Size(171, 21)
        Me.txt_CNPJ_Socio.TabIndex = 2
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(41, 60)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(55, 13)
        Me.Label26.TabIndex = 244
        Me.Label26.Text = "CPF/CNPJ"
        '
        'txt_Cargo_Socio
        '
        Me.txt_Cargo_Socio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cargo_Socio.Location = New System.Drawing.Point(112, 32)
        Me.txt_Cargo_Socio.Name = "txt_Cargo_Socio"
        Me.txt_Cargo_Socio.Size = New System.Drawing.Size(171, 21)
        Me.txt_Cargo_Socio.TabIndex = 1
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(60, 36)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(36, 13)
        Me.Label27.TabIndex = 243
        Me.Label27.Text = "Cargo"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(62, 11)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(34, 13)
        Me.Label28.TabIndex = 242
        Me.Label28.Text = "Nome"
        '
        'nav_Bar_Socios
        '
        Me.nav_Bar_Socios.AddNewItem = Nothing
        Me.nav_Bar_Socios.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Socios.CountItem = Me.ToolStripLabel11
        Me.nav_Bar_Socios.DeleteItem = Nothing
        Me.nav_Bar_Socios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Socio, Me.btn_Salva_Socio, Me.ToolStripSeparator5, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripSeparator8, Me.ToolStripTextBox11, Me.ToolStripLabel11, Me.ToolStripSeparator11, Me.ToolStripButton19, Me.ToolStripButton24, Me.lbl_IDSocio})
        Me.nav_Bar_Socios.Location = New System.Drawing.Point(3, 3)
        Me.nav_Bar_Socios.MoveFirstItem = Me.ToolStripButton13
        Me.nav_Bar_Socios.MoveLastItem = Me.ToolStripButton24
        Me.nav_Bar_Socios.MoveNextItem = Me.ToolStripButton19
        Me.nav_Bar_Socios.MovePreviousItem = Me.ToolStripButton14
        Me.nav_Bar_Socios.Name = "nav_Bar_Socios"
        Me.nav_Bar_Socios.PositionItem = Me.ToolStripTextBox11
        Me.nav_Bar_Socios.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Socios.TabIndex = 109
        Me.nav_Bar_Socios.Text = "BindingNavigator1"
        '
        'ToolStripLabel11
        '
        Me.ToolStripLabel11.Name = "ToolStripLabel11"
        Me.ToolStripLabel11.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel11.Text = "of {0}"
        Me.ToolStripLabel11.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Socio
        '
        Me.btn_Novo_Socio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Socio.Image = CType(resources.GetObject("btn_Novo_Socio.Image"), System.Drawing.Image)
        Me.btn_Novo_Socio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Socio.Name = "btn_Novo_Socio"
        Me.btn_Novo_Socio.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salva_Socio
        '
        Me.btn_Salva_Socio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salva_Socio.Image = CType(resources.GetObject("btn_Salva_Socio.Image"), System.Drawing.Image)
        Me.btn_Salva_Socio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salva_Socio.Name = "btn_Salva_Socio"
        Me.btn_Salva_Socio.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = CType(resources.GetObject("ToolStripButton13.Image"), System.Drawing.Image)
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton13.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton13.Text = "Mover para o início"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton14.Image = CType(resources.GetObject("ToolStripButton14.Image"), System.Drawing.Image)
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton14.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton14.Text = "Mover para o anterior"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox11
        '
        Me.ToolStripTextBox11.AccessibleName = "Position"
        Me.ToolStripTextBox11.AutoSize = False
        Me.ToolStripTextBox11.Name = "ToolStripTextBox11"
        Me.ToolStripTextBox11.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox11.Text = "0"
        Me.ToolStripTextBox11.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox11.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton19.Image = CType(resources.GetObject("ToolStripButton19.Image"), System.Drawing.Image)
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton19.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton19.Text = "Mover para o próximo"
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton24.Image = CType(resources.GetObject("ToolStripButton24.Image"), System.Drawing.Image)
        Me.ToolStripButton24.Name = "ToolStripButton24"
        Me.ToolStripButton24.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton24.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton24.Text = "Mover para o último"
        '
        'lbl_IDSocio
        '
        Me.lbl_IDSocio.Name = "lbl_IDSocio"
        Me.lbl_IDSocio.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDSocio.Text = "Codigo"
        Me.lbl_IDSocio.Visible = False
        '
        'tab_Bens
        '
        Me.tab_Bens.Controls.Add(Me.dgv_Bens)
        Me.tab_Bens.Controls.Add(Me.Panel4)
        Me.tab_Bens.Controls.Add(Me.nav_Bar_Bens)
        Me.tab_Bens.Location = New System.Drawing.Point(4, 22)
        Me.tab_Bens.Name = "tab_Bens"
        Me.tab_Bens.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Bens.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Bens.TabIndex = 11
        Me.tab_Bens.Text = "Bens / Propriedades"
        Me.tab_Bens.UseVisualStyleBackColor = True
        '
        'dgv_Bens
        '
        Me.dgv_Bens.AllowUserToAddRows = False
        Me.dgv_Bens.AllowUserToDeleteRows = False
        Me.dgv_Bens.AllowUserToOrderColumns = True
        Me.dgv_Bens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Bens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Bens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_TIPO, Me.VL_BEM, Me.DS_ENDERECO, Me.DS_NOME_PROPRIEDADE, Me.DS_LOCALIDADE, Me.DS_OBSERVACOES, Me.BTN_EXCLUIR_BEM, Me.CD_ID_BEM})
        Me.dgv_Bens.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Bens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Bens.Location = New System.Drawing.Point(3, 244)
        Me.dgv_Bens.Name = "dgv_Bens"
        Me.dgv_Bens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Bens.Size = New System.Drawing.Size(1022, 284)
        Me.dgv_Bens.TabIndex = 123
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txt_Observacoes)
        Me.Panel4.Controls.Add(Me.Label29)
        Me.Panel4.Controls.Add(Me.txt_Localidade)
        Me.Panel4.Controls.Add(Me.Label9)
        Me.Panel4.Controls.Add(Me.txt_NomePropriedade)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.cmb_Tipo_Bem)
        Me.Panel4.Controls.Add(Me.Label21)
        Me.Panel4.Controls.Add(Me.txt_Endereco_Bem)
        Me.Panel4.Controls.Add(Me.Label22)
        Me.Panel4.Controls.Add(Me.txt_Valor_Bem)
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 28)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1022, 216)
        Me.Panel4.TabIndex = 122
        '
        'txt_Observacoes
        '
        Me.txt_Observacoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Observacoes.Location = New System.Drawing.Point(156, 127)
        Me.txt_Observacoes.MaxLength = 500
        Me.txt_Observacoes.Multiline = True
        Me.txt_Observacoes.Name = "txt_Observacoes"
        Me.txt_Observacoes.Size = New System.Drawing.Size(588, 50)
        Me.txt_Observacoes.TabIndex = 228
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(73, 131)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(70, 13)
        Me.Label29.TabIndex = 236
        Me.Label29.Text = "Observações"
        '
        'txt_Localidade
        '
        Me.txt_Localidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Localidade.Location = New System.Drawing.Point(156, 103)
        Me.txt_Localidade.MaxLength = 100
        Me.txt_Localidade.Name = "txt_Localidade"
        Me.txt_Localidade.Size = New System.Drawing.Size(588, 21)
        Me.txt_Localidade.TabIndex = 227
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(86, 107)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 234
        Me.Label9.Text = "Localidade"
        '
        'txt_NomePropriedade
        '
        Me.txt_NomePropriedade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NomePropriedade.Location = New System.Drawing.Point(156, 80)
        Me.txt_NomePropriedade.MaxLength = 100
        Me.txt_NomePropriedade.Name = "txt_NomePropriedade"
        Me.txt_NomePropriedade.Size = New System.Drawing.Size(588, 21)
        Me.txt_NomePropriedade.TabIndex = 226
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(48, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 13)
        Me.Label8.TabIndex = 232
        Me.Label8.Text = "Nome Propriedade"
        '
        'cmb_Tipo_Bem
        '
        Me.cmb_Tipo_Bem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tipo_Bem.FormattingEnabled = True
        Me.cmb_Tipo_Bem.Items.AddRange(New Object() {"RESIDÊNCIAL", "COMERCIAL", "ALUGUEL", "AUTOMÓVEL", "MÁQUINAS", "GALPÃO", "IMPLEMENTO AGRICOLA", "ÁREA RURAL", "OUTROS", "ARRENDADO/PRÓPRIO"})
        Me.cmb_Tipo_Bem.Location = New System.Drawing.Point(156, 8)
        Me.cmb_Tipo_Bem.Name = "cmb_Tipo_Bem"
        Me.cmb_Tipo_Bem.Size = New System.Drawing.Size(224, 21)
        Me.cmb_Tipo_Bem.TabIndex = 229
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(116, 12)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(27, 13)
        Me.Label21.TabIndex = 230
        Me.Label21.Text = "Tipo"
        '
        'txt_Endereco_Bem
        '
        Me.txt_Endereco_Bem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco_Bem.Location = New System.Drawing.Point(156, 56)
        Me.txt_Endereco_Bem.Name = "txt_Endereco_Bem"
        Me.txt_Endereco_Bem.Size = New System.Drawing.Size(588, 21)
        Me.txt_Endereco_Bem.TabIndex = 225
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(91, 60)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 228
        Me.Label22.Text = "Endereço"
        '
        'txt_Valor_Bem
        '
        Me.txt_Valor_Bem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Valor_Bem.Location = New System.Drawing.Point(156, 32)
        Me.txt_Valor_Bem.Name = "txt_Valor_Bem"
        Me.txt_Valor_Bem.Size = New System.Drawing.Size(85, 21)
        Me.txt_Valor_Bem.TabIndex = 224
        Me.txt_Valor_Bem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(112, 36)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(31, 13)
        Me.Label23.TabIndex = 227
        Me.Label23.Text = "Valor"
        '
        'nav_Bar_Bens
        '
        Me.nav_Bar_Bens.AddNewItem = Nothing
        Me.nav_Bar_Bens.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Bens.CountItem = Me.ToolStripLabel12
        Me.nav_Bar_Bens.DeleteItem = Nothing
        Me.nav_Bar_Bens.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Bem, Me.btn_Salvar_Bem, Me.ToolStripSeparator6, Me.ToolStripButton29, Me.ToolStripButton30, Me.ToolStripSeparator16, Me.ToolStripTextBox12, Me.ToolStripLabel12, Me.ToolStripSeparator19, Me.ToolStripButton35, Me.ToolStripButton36, Me.lbl_IDBem})
        Me.nav_Bar_Bens.Location = New System.Drawing.Point(3, 3)
        Me.nav_Bar_Bens.MoveFirstItem = Me.ToolStripButton29
        Me.nav_Bar_Bens.MoveLastItem = Me.ToolStripButton36
        Me.nav_Bar_Bens.MoveNextItem = Me.ToolStripButton35
        Me.nav_Bar_Bens.MovePreviousItem = Me.ToolStripButton30
        Me.nav_Bar_Bens.Name = "nav_Bar_Bens"
        Me.nav_Bar_Bens.PositionItem = Me.ToolStripTextBox12
        Me.nav_Bar_Bens.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Bens.TabIndex = 109
        Me.nav_Bar_Bens.Text = "BindingNavigator1"
        '
        'ToolStripLabel12
        '
        Me.ToolStripLabel12.Name = "ToolStripLabel12"
        Me.ToolStripLabel12.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel12.Text = "of {0}"
        Me.ToolStripLabel12.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Bem
        '
        Me.btn_Novo_Bem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Bem.Image = CType(resources.GetObject("btn_Novo_Bem.Image"), System.Drawing.Image)
        Me.btn_Novo_Bem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Bem.Name = "btn_Novo_Bem"
        Me.btn_Novo_Bem.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salvar_Bem
        '
        Me.btn_Salvar_Bem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar_Bem.Image = CType(resources.GetObject("btn_Salvar_Bem.Image"), System.Drawing.Image)
        Me.btn_Salvar_Bem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar_Bem.Name = "btn_Salvar_Bem"
        Me.btn_Salvar_Bem.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton29.Image = CType(resources.GetObject("ToolStripButton29.Image"), System.Drawing.Image)
        Me.ToolStripButton29.Name = "ToolStripButton29"
        Me.ToolStripButton29.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton29.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton29.Text = "Mover para o início"
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton30.Image = CType(resources.GetObject("ToolStripButton30.Image"), System.Drawing.Image)
        Me.ToolStripButton30.Name = "ToolStripButton30"
        Me.ToolStripButton30.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton30.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton30.Text = "Mover para o anterior"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox12
        '
        Me.ToolStripTextBox12.AccessibleName = "Position"
        Me.ToolStripTextBox12.AutoSize = False
        Me.ToolStripTextBox12.Name = "ToolStripTextBox12"
        Me.ToolStripTextBox12.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox12.Text = "0"
        Me.ToolStripTextBox12.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox12.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton35
        '
        Me.ToolStripButton35.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton35.Image = CType(resources.GetObject("ToolStripButton35.Image"), System.Drawing.Image)
        Me.ToolStripButton35.Name = "ToolStripButton35"
        Me.ToolStripButton35.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton35.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton35.Text = "Mover para o próximo"
        '
        'ToolStripButton36
        '
        Me.ToolStripButton36.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton36.Image = CType(resources.GetObject("ToolStripButton36.Image"), System.Drawing.Image)
        Me.ToolStripButton36.Name = "ToolStripButton36"
        Me.ToolStripButton36.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton36.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton36.Text = "Mover para o último"
        '
        'lbl_IDBem
        '
        Me.lbl_IDBem.Name = "lbl_IDBem"
        Me.lbl_IDBem.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDBem.Text = "Codigo"
        Me.lbl_IDBem.Visible = False
        '
        'tab_Contas
        '
        Me.tab_Contas.Controls.Add(Me.dgv_Contas)
        Me.tab_Contas.Controls.Add(Me.Panel1)
        Me.tab_Contas.Location = New System.Drawing.Point(4, 22)
        Me.tab_Contas.Name = "tab_Contas"
        Me.tab_Contas.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Contas.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Contas.TabIndex = 13
        Me.tab_Contas.Text = "Contas Bancárias"
        Me.tab_Contas.UseVisualStyleBackColor = True
        '
        'dgv_Contas
        '
        Me.dgv_Contas.AllowUserToAddRows = False
        Me.dgv_Contas.AllowUserToDeleteRows = False
        Me.dgv_Contas.AllowUserToOrderColumns = True
        Me.dgv_Contas.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Contas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Contas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_BACEN, Me.DS_BACEN, Me.DS_GERENTE, Me.NR_TELEFONE_CONTA, Me.NR_AGENCIA, Me.NR_CONTA, Me.DT_ABERTURA, Me.BTN_EXCLUIR_CONTA, Me.CD_ID_CONTA, Me.X_UTILIZA_DDA, Me.DS_OBS})
        Me.dgv_Contas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Contas.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Contas.Location = New System.Drawing.Point(3, 232)
        Me.dgv_Contas.Name = "dgv_Contas"
        Me.dgv_Contas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Contas.Size = New System.Drawing.Size(1022, 296)
        Me.dgv_Contas.TabIndex = 117
        '
        'CD_BACEN
        '
        Me.CD_BACEN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_BACEN.DataPropertyName = "CD_BACEN"
        Me.CD_BACEN.HeaderText = "Cód."
        Me.CD_BACEN.Name = "CD_BACEN"
        Me.CD_BACEN.Width = 40
        '
        'DS_BACEN
        '
        Me.DS_BACEN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_BACEN.DataPropertyName = "DS_BACEN"
        Me.DS_BACEN.HeaderText = "Banco"
        Me.DS_BACEN.Name = "DS_BACEN"
        '
        'DS_GERENTE
        '
        Me.DS_GERENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_GERENTE.DataPropertyName = "DS_GERENTE"
        Me.DS_GERENTE.HeaderText = "Gerente"
        Me.DS_GERENTE.Name = "DS_GERENTE"
        Me.DS_GERENTE.ReadOnly = True
        Me.DS_GERENTE.Width = 150
        '
        'NR_TELEFONE_CONTA
        '
        Me.NR_TELEFONE_CONTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_TELEFONE_CONTA.DataPropertyName = "NR_TELEFONE"
        Me.NR_TELEFONE_CONTA.HeaderText = "Telefone"
        Me.NR_TELEFONE_CONTA.Name = "NR_TELEFONE_CONTA"
        Me.NR_TELEFONE_CONTA.ReadOnly = True
        Me.NR_TELEFONE_CONTA.Width = 120
        '
        'NR_AGENCIA
        '
        Me.NR_AGENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_AGENCIA.DataPropertyName = "NR_AGENCIA"
        Me.NR_AGENCIA.HeaderText = "Agência"
        Me.NR_AGENCIA.Name = "NR_AGENCIA"
        '
        'NR_CONTA
        '
        Me.NR_CONTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CONTA.DataPropertyName = "NR_CONTA"
        Me.NR_CONTA.HeaderText = "Conta"
        Me.NR_CONTA.Name = "NR_CONTA"
        '
        'DT_ABERTURA
        '
        Me.DT_ABERTURA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_ABERTURA.DataPropertyName = "DT_ABERTURA"
        Me.DT_ABERTURA.HeaderText = "Dt. Abertura"
        Me.DT_ABERTURA.Name = "DT_ABERTURA"
        '
        'BTN_EXCLUIR_CONTA
        '
        Me.BTN_EXCLUIR_CONTA.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_CONTA.HeaderText = ""
        Me.BTN_EXCLUIR_CONTA.Name = "BTN_EXCLUIR_CONTA"
        Me.BTN_EXCLUIR_CONTA.Text = ""
        '
        'CD_ID_CONTA
        '
        Me.CD_ID_CONTA.DataPropertyName = "CD_ID"
        Me.CD_ID_CONTA.HeaderText = "CD_ID"
        Me.CD_ID_CONTA.Name = "CD_ID_CONTA"
        Me.CD_ID_CONTA.Visible = False
        '
        'X_UTILIZA_DDA
        '
        Me.X_UTILIZA_DDA.DataPropertyName = "X_UTILIZA_DDA"
        Me.X_UTILIZA_DDA.HeaderText = "Usa DDA"
        Me.X_UTILIZA_DDA.Name = "X_UTILIZA_DDA"
        Me.X_UTILIZA_DDA.Visible = False
        '
        'DS_OBS
        '
        Me.DS_OBS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBS.DataPropertyName = "DS_OBS"
        Me.DS_OBS.HeaderText = "Observações"
        Me.DS_OBS.Name = "DS_OBS"
        Me.DS_OBS.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txt_OBS_Conta)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.cmb_Utiliza_DDA)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txt_DtAbertura_Conta)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.txt_Conta)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.txt_Gerente_Conta)
        Me.Panel1.Controls.Add(Me.txt_Agencia_Conta)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.txt_Telefone_Conta)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.nav_Bar_Contas)
        Me.Panel1.Controls.Add(Me.lbl_Bacen)
        Me.Panel1.Controls.Add(Me.btn_Bacen)
        Me.Panel1.Controls.Add(Me.txt_Bacen)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1022, 229)
        Me.Panel1.TabIndex = 116
        '
        'txt_OBS_Conta
        '
        Me.txt_OBS_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS_Conta.Location = New System.Drawing.Point(143, 177)
        Me.txt_OBS_Conta.MaxLength = 200
        Me.txt_OBS_Conta.Name = "txt_OBS_Conta"
        Me.txt_OBS_Conta.Size = New System.Drawing.Size(551, 21)
        Me.txt_OBS_Conta.TabIndex = 238
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(62, 181)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 252
        Me.Label5.Text = "Observações"
        '
        'cmb_Utiliza_DDA
        '
        Me.cmb_Utiliza_DDA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Utiliza_DDA.FormattingEnabled = True
        Me.cmb_Utiliza_DDA.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Utiliza_DDA.Location = New System.Drawing.Point(143, 201)
        Me.cmb_Utiliza_DDA.Name = "cmb_Utiliza_DDA"
        Me.cmb_Utiliza_DDA.Size = New System.Drawing.Size(85, 21)
        Me.cmb_Utiliza_DDA.TabIndex = 239
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 205)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 240
        Me.Label4.Text = "Utiliza Conta para DDA"
        '
        'txt_DtAbertura_Conta
        '
        Me.txt_DtAbertura_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtAbertura_Conta.Location = New System.Drawing.Point(143, 153)
        Me.txt_DtAbertura_Conta.Name = "txt_DtAbertura_Conta"
        Me.txt_DtAbertura_Conta.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtAbertura_Conta.TabIndex = 237
        Me.txt_DtAbertura_Conta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(44, 156)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 13)
        Me.Label20.TabIndex = 238
        Me.Label20.Text = "Data Abertura"
        '
        'txt_Conta
        '
        Me.txt_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta.Location = New System.Drawing.Point(143, 129)
        Me.txt_Conta.MaxLength = 10
        Me.txt_Conta.Name = "txt_Conta"
        Me.txt_Conta.Size = New System.Drawing.Size(85, 21)
        Me.txt_Conta.TabIndex = 235
        Me.txt_Conta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(96, 132)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(36, 13)
        Me.Label16.TabIndex = 236
        Me.Label16.Text = "Conta"
        '
        'txt_Gerente_Conta
        '
        Me.txt_Gerente_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Gerente_Conta.Location = New System.Drawing.Point(143, 57)
        Me.txt_Gerente_Conta.MaxLength = 100
        Me.txt_Gerente_Conta.Name = "txt_Gerente_Conta"
        Me.txt_Gerente_Conta.Size = New System.Drawing.Size(282, 21)
        Me.txt_Gerente_Conta.TabIndex = 229
        '
        'txt_Agencia_Conta
        '
        Me.txt_Agencia_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Agencia_Conta.Location = New System.Drawing.Point(143, 105)
        Me.txt_Agencia_Conta.MaxLength = 10
        Me.txt_Agencia_Conta.Name = "txt_Agencia_Conta"
        Me.txt_Agencia_Conta.Size = New System.Drawing.Size(85, 21)
        Me.txt_Agencia_Conta.TabIndex = 231
        Me.txt_Agencia_Conta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(87, 109)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 234
        Me.Label17.Text = "Agência"
        '
        'txt_Telefone_Conta
        '
        Me.txt_Telefone_Conta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone_Conta.Location = New System.Drawing.Point(143, 81)
        Me.txt_Telefone_Conta.Name = "txt_Telefone_Conta"
        Me.txt_Telefone_Conta.Size = New System.Drawing.Size(85, 21)
        Me.txt_Telefone_Conta.TabIndex = 230
        Me.txt_Telefone_Conta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(83, 85)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(49, 13)
        Me.Label18.TabIndex = 233
        Me.Label18.Text = "Telefone"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(86, 61)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(46, 13)
        Me.Label19.TabIndex = 232
        Me.Label19.Text = "Gerente"
        '
        'nav_Bar_Contas
        '
        Me.nav_Bar_Contas.AddNewItem = Nothing
        Me.nav_Bar_Contas.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Contas.CountItem = Me.ToolStripLabel14
        Me.nav_Bar_Contas.DeleteItem = Nothing
        Me.nav_Bar_Contas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Conta, Me.btn_Salvar_Conta, Me.ToolStripSeparator7, Me.ToolStripButton53, Me.ToolStripButton54, Me.ToolStripSeparator28, Me.ToolStripTextBox14, Me.ToolStripLabel14, Me.ToolStripSeparator29, Me.ToolStripButton55, Me.ToolStripButton56, Me.lbl_IDConta})
        Me.nav_Bar_Contas.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar_Contas.MoveFirstItem = Me.ToolStripButton53
        Me.nav_Bar_Contas.MoveLastItem = Me.ToolStripButton56
        Me.nav_Bar_Contas.MoveNextItem = Me.ToolStripButton55
        Me.nav_Bar_Contas.MovePreviousItem = Me.ToolStripButton54
        Me.nav_Bar_Contas.Name = "nav_Bar_Contas"
        Me.nav_Bar_Contas.PositionItem = Me.ToolStripTextBox14
        Me.nav_Bar_Contas.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Contas.TabIndex = 116
        Me.nav_Bar_Contas.Text = "BindingNavigator1"
        '
        'ToolStripLabel14
        '
        Me.ToolStripLabel14.Name = "ToolStripLabel14"
        Me.ToolStripLabel14.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel14.Text = "of {0}"
        Me.ToolStripLabel14.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Conta
        '
        Me.btn_Novo_Conta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Conta.Image = CType(resources.GetObject("btn_Novo_Conta.Image"), System.Drawing.Image)
        Me.btn_Novo_Conta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Conta.Name = "btn_Novo_Conta"
        Me.btn_Novo_Conta.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salvar_Conta
        '
        Me.btn_Salvar_Conta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar_Conta.Image = CType(resources.GetObject("btn_Salvar_Conta.Image"), System.Drawing.Image)
        Me.btn_Salvar_Conta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar_Conta.Name = "btn_Salvar_Conta"
        Me.btn_Salvar_Conta.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton53
        '
        Me.ToolStripButton53.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton53.Image = CType(resources.GetObject("ToolStripButton53.Image"), System.Drawing.Image)
        Me.ToolStripButton53.Name = "ToolStripButton53"
        Me.ToolStripButton53.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton53.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton53.Text = "Mover para o início"
        '
        'ToolStripButton54
        '
        Me.ToolStripButton54.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton54.Image = CType(resources.GetObject("ToolStripButton54.Image"), System.Drawing.Image)
        Me.ToolStripButton54.Name = "ToolStripButton54"
        Me.ToolStripButton54.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton54.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton54.Text = "Mover para o anterior"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox14
        '
        Me.ToolStripTextBox14.AccessibleName = "Position"
        Me.ToolStripTextBox14.AutoSize = False
        Me.ToolStripTextBox14.Name = "ToolStripTextBox14"
        Me.ToolStripTextBox14.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox14.Text = "0"
        Me.ToolStripTextBox14.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox14.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton55
        '
        Me.ToolStripButton55.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton55.Image = CType(resources.GetObject("ToolStripButton55.Image"), System.Drawing.Image)
        Me.ToolStripButton55.Name = "ToolStripButton55"
        Me.ToolStripButton55.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton55.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton55.Text = "Mover para o próximo"
        '
        'ToolStripButton56
        '
        Me.ToolStripButton56.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton56.Image = CType(resources.GetObject("ToolStripButton56.Image"), System.Drawing.Image)
        Me.ToolStripButton56.Name = "ToolStripButton56"
        Me.ToolStripButton56.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton56.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton56.Text = "Mover para o último"
        '
        'lbl_IDConta
        '
        Me.lbl_IDConta.Name = "lbl_IDConta"
        Me.lbl_IDConta.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDConta.Text = "Codigo"
        Me.lbl_IDConta.Visible = False
        '
        'lbl_Bacen
        '
        Me.lbl_Bacen.AutoSize = True
        Me.lbl_Bacen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Bacen.Location = New System.Drawing.Point(231, 37)
        Me.lbl_Bacen.Name = "lbl_Bacen"
        Me.lbl_Bacen.Size = New System.Drawing.Size(44, 13)
        Me.lbl_Bacen.TabIndex = 115
        Me.lbl_Bacen.Text = "BANCO"
        '
        'btn_Bacen
        '
        Me.btn_Bacen.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Bacen.Location = New System.Drawing.Point(204, 32)
        Me.btn_Bacen.Name = "btn_Bacen"
        Me.btn_Bacen.Size = New System.Drawing.Size(25, 23)
        Me.btn_Bacen.TabIndex = 1
        Me.btn_Bacen.TabStop = False
        Me.btn_Bacen.Text = "..."
        Me.btn_Bacen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Bacen.UseVisualStyleBackColor = True
        '
        'txt_Bacen
        '
        Me.txt_Bacen.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bacen.Location = New System.Drawing.Point(143, 33)
        Me.txt_Bacen.Name = "txt_Bacen"
        Me.txt_Bacen.Size = New System.Drawing.Size(60, 21)
        Me.txt_Bacen.TabIndex = 0
        Me.txt_Bacen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(91, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 13)
        Me.Label3.TabIndex = 114
        Me.Label3.Text = "Banco"
        '
        'tab_Referencias
        '
        Me.tab_Referencias.Controls.Add(Me.dgv_Referencias)
        Me.tab_Referencias.Controls.Add(Me.Panel2)
        Me.tab_Referencias.Location = New System.Drawing.Point(4, 22)
        Me.tab_Referencias.Name = "tab_Referencias"
        Me.tab_Referencias.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Referencias.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Referencias.TabIndex = 14
        Me.tab_Referencias.Text = "Referências Comerciais"
        Me.tab_Referencias.UseVisualStyleBackColor = True
        '
        'dgv_Referencias
        '
        Me.dgv_Referencias.AllowUserToAddRows = False
        Me.dgv_Referencias.AllowUserToDeleteRows = False
        Me.dgv_Referencias.AllowUserToOrderColumns = True
        Me.dgv_Referencias.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Referencias.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Referencias.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_NOME_REFERENCIA, Me.DS_EMPRESA_REFERENCIA, Me.NR_TELEFONE_REFERENCIA, Me.DS_OBS_REFERENCIA, Me.BTN_EXCLUIR_REFERENCIA, Me.CD_ID_REFERENCIA})
        Me.dgv_Referencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Referencias.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Referencias.Location = New System.Drawing.Point(3, 185)
        Me.dgv_Referencias.Name = "dgv_Referencias"
        Me.dgv_Referencias.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Referencias.Size = New System.Drawing.Size(1022, 343)
        Me.dgv_Referencias.TabIndex = 118
        '
        'DS_NOME_REFERENCIA
        '
        Me.DS_NOME_REFERENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_NOME_REFERENCIA.DataPropertyName = "DS_NOME"
        Me.DS_NOME_REFERENCIA.HeaderText = "Nome"
        Me.DS_NOME_REFERENCIA.Name = "DS_NOME_REFERENCIA"
        Me.DS_NOME_REFERENCIA.ReadOnly = True
        Me.DS_NOME_REFERENCIA.Width = 200
        '
        'DS_EMPRESA_REFERENCIA
        '
        Me.DS_EMPRESA_REFERENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_EMPRESA_REFERENCIA.DataPropertyName = "DS_EMPRESA"
        Me.DS_EMPRESA_REFERENCIA.HeaderText = "Empresa"
        Me.DS_EMPRESA_REFERENCIA.Name = "DS_EMPRESA_REFERENCIA"
        Me.DS_EMPRESA_REFERENCIA.ReadOnly = True
        Me.DS_EMPRESA_REFERENCIA.Width = 200
        '
        'NR_TELEFONE_REFERENCIA
        '
        Me.NR_TELEFONE_REFERENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_TELEFONE_REFERENCIA.DataPropertyName = "NR_TELEFONE"
        Me.NR_TELEFONE_REFERENCIA.HeaderText = "Telefone"
        Me.NR_TELEFONE_REFERENCIA.Name = "NR_TELEFONE_REFERENCIA"
        '
        'DS_OBS_REFERENCIA
        '
        Me.DS_OBS_REFERENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_OBS_REFERENCIA.DataPropertyName = "DS_OBS"
        Me.DS_OBS_REFERENCIA.HeaderText = "Observações"
        Me.DS_OBS_REFERENCIA.Name = "DS_OBS_REFERENCIA"
        '
        'BTN_EXCLUIR_REFERENCIA
        '
        Me.BTN_EXCLUIR_REFERENCIA.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_REFERENCIA.HeaderText = ""
        Me.BTN_EXCLUIR_REFERENCIA.Name = "BTN_EXCLUIR_REFERENCIA"
        Me.BTN_EXCLUIR_REFERENCIA.Text = ""
        '
        'CD_ID_REFERENCIA
        '
        Me.CD_ID_REFERENCIA.DataPropertyName = "CD_ID"
        Me.CD_ID_REFERENCIA.HeaderText = "CD_ID"
        Me.CD_ID_REFERENCIA.Name = "CD_ID_REFERENCIA"
        Me.CD_ID_REFERENCIA.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txt_OBS_Referencia)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.txt_Nome_Referencia)
        Me.Panel2.Controls.Add(Me.txt_Telefone_Referencia)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.txt_Empresa_Referencia)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.nav_Bar_Referencias)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1022, 182)
        Me.Panel2.TabIndex = 117
        '
        'txt_OBS_Referencia
        '
        Me.txt_OBS_Referencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS_Referencia.Location = New System.Drawing.Point(95, 105)
        Me.txt_OBS_Referencia.Multiline = True
        Me.txt_OBS_Referencia.Name = "txt_OBS_Referencia"
        Me.txt_OBS_Referencia.Size = New System.Drawing.Size(551, 60)
        Me.txt_OBS_Referencia.TabIndex = 227
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(10, 109)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(70, 13)
        Me.Label15.TabIndex = 228
        Me.Label15.Text = "Observações"
        '
        'txt_Nome_Referencia
        '
        Me.txt_Nome_Referencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nome_Referencia.Location = New System.Drawing.Point(95, 33)
        Me.txt_Nome_Referencia.Name = "txt_Nome_Referencia"
        Me.txt_Nome_Referencia.Size = New System.Drawing.Size(280, 21)
        Me.txt_Nome_Referencia.TabIndex = 221
        '
        'txt_Telefone_Referencia
        '
        Me.txt_Telefone_Referencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone_Referencia.Location = New System.Drawing.Point(95, 81)
        Me.txt_Telefone_Referencia.Name = "txt_Telefone_Referencia"
        Me.txt_Telefone_Referencia.Size = New System.Drawing.Size(85, 21)
        Me.txt_Telefone_Referencia.TabIndex = 223
        Me.txt_Telefone_Referencia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(31, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 226
        Me.Label7.Text = "Telefone"
        '
        'txt_Empresa_Referencia
        '
        Me.txt_Empresa_Referencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa_Referencia.Location = New System.Drawing.Point(95, 57)
        Me.txt_Empresa_Referencia.Name = "txt_Empresa_Referencia"
        Me.txt_Empresa_Referencia.Size = New System.Drawing.Size(280, 21)
        Me.txt_Empresa_Referencia.TabIndex = 222
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(32, 61)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 13)
        Me.Label10.TabIndex = 225
        Me.Label10.Text = "Empresa"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(46, 37)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(34, 13)
        Me.Label14.TabIndex = 224
        Me.Label14.Text = "Nome"
        '
        'nav_Bar_Referencias
        '
        Me.nav_Bar_Referencias.AddNewItem = Nothing
        Me.nav_Bar_Referencias.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Referencias.CountItem = Me.ToolStripLabel1
        Me.nav_Bar_Referencias.DeleteItem = Nothing
        Me.nav_Bar_Referencias.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Referencia, Me.btn_Salvar_Referencia, Me.ToolStripSeparator9, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.lbl_IDReferencia})
        Me.nav_Bar_Referencias.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar_Referencias.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar_Referencias.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar_Referencias.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar_Referencias.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar_Referencias.Name = "nav_Bar_Referencias"
        Me.nav_Bar_Referencias.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar_Referencias.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Referencias.TabIndex = 116
        Me.nav_Bar_Referencias.Text = "BindingNavigator1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel1.Text = "of {0}"
        Me.ToolStripLabel1.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Referencia
        '
        Me.btn_Novo_Referencia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Referencia.Image = CType(resources.GetObject("btn_Novo_Referencia.Image"), System.Drawing.Image)
        Me.btn_Novo_Referencia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Referencia.Name = "btn_Novo_Referencia"
        Me.btn_Novo_Referencia.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salvar_Referencia
        '
        Me.btn_Salvar_Referencia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar_Referencia.Image = CType(resources.GetObject("btn_Salvar_Referencia.Image"), System.Drawing.Image)
        Me.btn_Salvar_Referencia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar_Referencia.Name = "btn_Salvar_Referencia"
        Me.btn_Salvar_Referencia.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Mover para o início"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Mover para o anterior"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AccessibleName = "Position"
        Me.ToolStripTextBox1.AutoSize = False
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox1.Text = "0"
        Me.ToolStripTextBox1.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox1.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Mover para o próximo"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Mover para o último"
        '
        'lbl_IDReferencia
        '
        Me.lbl_IDReferencia.Name = "lbl_IDReferencia"
        Me.lbl_IDReferencia.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDReferencia.Text = "Codigo"
        Me.lbl_IDReferencia.Visible = False
        '
        'tab_Consultas
        '
        Me.tab_Consultas.Controls.Add(Me.dgv_Consultas)
        Me.tab_Consultas.Controls.Add(Me.Panel3)
        Me.tab_Consultas.Location = New System.Drawing.Point(4, 22)
        Me.tab_Consultas.Name = "tab_Consultas"
        Me.tab_Consultas.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Consultas.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Consultas.TabIndex = 15
        Me.tab_Consultas.Text = "Consultas"
        Me.tab_Consultas.UseVisualStyleBackColor = True
        '
        'dgv_Consultas
        '
        Me.dgv_Consultas.AllowUserToAddRows = False
        Me.dgv_Consultas.AllowUserToDeleteRows = False
        Me.dgv_Consultas.AllowUserToOrderColumns = True
        Me.dgv_Consultas.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Consultas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Consultas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DT_CONSULTA, Me.DS_RESULTADO, Me.DS_OBS_CONSULTA, Me.DS_ORGAO, Me.BTN_EXCLUIR_CONSULTA, Me.CD_ID_CONSULTA})
        Me.dgv_Consultas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Consultas.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Consultas.Location = New System.Drawing.Point(3, 172)
        Me.dgv_Consultas.Name = "dgv_Consultas"
        Me.dgv_Consultas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Consultas.Size = New System.Drawing.Size(1022, 356)
        Me.dgv_Consultas.TabIndex = 120
        '
        'DT_CONSULTA
        '
        Me.DT_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_CONSULTA.DataPropertyName = "DT_CONSULTA"
        Me.DT_CONSULTA.HeaderText = "Data"
        Me.DT_CONSULTA.Name = "DT_CONSULTA"
        Me.DT_CONSULTA.ReadOnly = True
        '
        'DS_RESULTADO
        '
        Me.DS_RESULTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_RESULTADO.DataPropertyName = "DS_RESULTADO"
        Me.DS_RESULTADO.HeaderText = "Resultado"
        Me.DS_RESULTADO.Name = "DS_RESULTADO"
        Me.DS_RESULTADO.ReadOnly = True
        Me.DS_RESULTADO.Width = 200
        '
        'DS_OBS_CONSULTA
        '
        Me.DS_OBS_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_OBS_CONSULTA.DataPropertyName = "DS_OBS"
        Me.DS_OBS_CONSULTA.HeaderText = "Observações"
        Me.DS_OBS_CONSULTA.Name = "DS_OBS_CONSULTA"
        '
        'DS_ORGAO
        '
        Me.DS_ORGAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ORGAO.DataPropertyName = "DS_ORGAO"
        Me.DS_ORGAO.HeaderText = "Órgão"
        Me.DS_ORGAO.Name = "DS_ORGAO"
        '
        'BTN_EXCLUIR_CONSULTA
        '
        Me.BTN_EXCLUIR_CONSULTA.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_CONSULTA.HeaderText = ""
        Me.BTN_EXCLUIR_CONSULTA.Name = "BTN_EXCLUIR_CONSULTA"
        Me.BTN_EXCLUIR_CONSULTA.Text = ""
        '
        'CD_ID_CONSULTA
        '
        Me.CD_ID_CONSULTA.DataPropertyName = "CD_ID"
        Me.CD_ID_CONSULTA.HeaderText = "CD_ID"
        Me.CD_ID_CONSULTA.Name = "CD_ID_CONSULTA"
        Me.CD_ID_CONSULTA.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmb_OrgaoConsulta)
        Me.Panel3.Controls.Add(Me.Label56)
        Me.Panel3.Controls.Add(Me.txt_DtConsulta)
        Me.Panel3.Controls.Add(Me.txt_OBSConsulta)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.txt_ResultadoConsulta)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.nav_Bar_Consultas)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1022, 169)
        Me.Panel3.TabIndex = 119
        '
        'cmb_OrgaoConsulta
        '
        Me.cmb_OrgaoConsulta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_OrgaoConsulta.FormattingEnabled = True
        Me.cmb_OrgaoConsulta.Items.AddRange(New Object() {"SERASA", "SPC"})
        Me.cmb_OrgaoConsulta.Location = New System.Drawing.Point(94, 105)
        Me.cmb_OrgaoConsulta.Name = "cmb_OrgaoConsulta"
        Me.cmb_OrgaoConsulta.Size = New System.Drawing.Size(138, 21)
        Me.cmb_OrgaoConsulta.TabIndex = 221
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(42, 109)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(37, 13)
        Me.Label56.TabIndex = 222
        Me.Label56.Text = "Órgão"
        '
        'txt_DtConsulta
        '
        Me.txt_DtConsulta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtConsulta.Location = New System.Drawing.Point(94, 33)
        Me.txt_DtConsulta.Name = "txt_DtConsulta"
        Me.txt_DtConsulta.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtConsulta.TabIndex = 215
        Me.txt_DtConsulta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_OBSConsulta
        '
        Me.txt_OBSConsulta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBSConsulta.Location = New System.Drawing.Point(94, 81)
        Me.txt_OBSConsulta.Name = "txt_OBSConsulta"
        Me.txt_OBSConsulta.Size = New System.Drawing.Size(551, 21)
        Me.txt_OBSConsulta.TabIndex = 217
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(9, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 13)
        Me.Label11.TabIndex = 220
        Me.Label11.Text = "Observações"
        '
        'txt_ResultadoConsulta
        '
        Me.txt_ResultadoConsulta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ResultadoConsulta.Location = New System.Drawing.Point(94, 57)
        Me.txt_ResultadoConsulta.Name = "txt_ResultadoConsulta"
        Me.txt_ResultadoConsulta.Size = New System.Drawing.Size(283, 21)
        Me.txt_ResultadoConsulta.TabIndex = 216
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(24, 61)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(55, 13)
        Me.Label12.TabIndex = 219
        Me.Label12.Text = "Resultado"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(49, 37)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 13)
        Me.Label13.TabIndex = 218
        Me.Label13.Text = "Data"
        '
        'nav_Bar_Consultas
        '
        Me.nav_Bar_Consultas.AddNewItem = Nothing
        Me.nav_Bar_Consultas.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Consultas.CountItem = Me.ToolStripLabel2
        Me.nav_Bar_Consultas.DeleteItem = Nothing
        Me.nav_Bar_Consultas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Consulta, Me.btn_Salvar_Consulta, Me.ToolStripSeparator10, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripSeparator3, Me.ToolStripTextBox2, Me.ToolStripLabel2, Me.ToolStripSeparator4, Me.ToolStripButton7, Me.ToolStripButton8, Me.lbl_IDConsulta})
        Me.nav_Bar_Consultas.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar_Consultas.MoveFirstItem = Me.ToolStripButton5
        Me.nav_Bar_Consultas.MoveLastItem = Me.ToolStripButton8
        Me.nav_Bar_Consultas.MoveNextItem = Me.ToolStripButton7
        Me.nav_Bar_Consultas.MovePreviousItem = Me.ToolStripButton6
        Me.nav_Bar_Consultas.Name = "nav_Bar_Consultas"
        Me.nav_Bar_Consultas.PositionItem = Me.ToolStripTextBox2
        Me.nav_Bar_Consultas.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Consultas.TabIndex = 116
        Me.nav_Bar_Consultas.Text = "BindingNavigator2"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel2.Text = "of {0}"
        Me.ToolStripLabel2.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Consulta
        '
        Me.btn_Novo_Consulta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Consulta.Image = CType(resources.GetObject("btn_Novo_Consulta.Image"), System.Drawing.Image)
        Me.btn_Novo_Consulta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Consulta.Name = "btn_Novo_Consulta"
        Me.btn_Novo_Consulta.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salvar_Consulta
        '
        Me.btn_Salvar_Consulta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar_Consulta.Image = CType(resources.GetObject("btn_Salvar_Consulta.Image"), System.Drawing.Image)
        Me.btn_Salvar_Consulta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar_Consulta.Name = "btn_Salvar_Consulta"
        Me.btn_Salvar_Consulta.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Mover para o início"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "Mover para o anterior"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.AccessibleName = "Position"
        Me.ToolStripTextBox2.AutoSize = False
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox2.Text = "0"
        Me.ToolStripTextBox2.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox2.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton7.Text = "Mover para o próximo"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton8.Text = "Mover para o último"
        '
        'lbl_IDConsulta
        '
        Me.lbl_IDConsulta.Name = "lbl_IDConsulta"
        Me.lbl_IDConsulta.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDConsulta.Text = "Codigo"
        Me.lbl_IDConsulta.Visible = False
        '
        'tab_Historicos
        '
        Me.tab_Historicos.Controls.Add(Me.dgv_Historico_Alteracoes)
        Me.tab_Historicos.Location = New System.Drawing.Point(4, 22)
        Me.tab_Historicos.Name = "tab_Historicos"
        Me.tab_Historicos.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Historicos.Size = New System.Drawing.Size(1028, 531)
        Me.tab_Historicos.TabIndex = 16
        Me.tab_Historicos.Text = "Histórico Alterações Limite"
        Me.tab_Historicos.UseVisualStyleBackColor = True
        '
        'dgv_Historico_Alteracoes
        '
        Me.dgv_Historico_Alteracoes.AllowUserToAddRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToDeleteRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToOrderColumns = True
        Me.dgv_Historico_Alteracoes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Historico_Alteracoes.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Historico_Alteracoes.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ID, Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.DT_CADASTRO, Me.DS_LOGIN, Me.VL_LIMITE_ANTERIOR, Me.VL_LIMITE_ATUAL})
        Me.dgv_Historico_Alteracoes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Historico_Alteracoes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Historico_Alteracoes.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Historico_Alteracoes.Name = "dgv_Historico_Alteracoes"
        Me.dgv_Historico_Alteracoes.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Historico_Alteracoes.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Historico_Alteracoes.RowTemplate.Height = 16
        Me.dgv_Historico_Alteracoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Historico_Alteracoes.Size = New System.Drawing.Size(1022, 525)
        Me.dgv_Historico_Alteracoes.TabIndex = 9
        '
        'CD_ID
        '
        Me.CD_ID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ID.DataPropertyName = "CD_ID"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ID.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_ID.FillWeight = 47.70442!
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 40
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle4
        Me.CD_ENTIDADE.HeaderText = "Cód."
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.Width = 40
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.Format = "d"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.DS_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle8
        Me.DS_ENTIDADE.FillWeight = 129.813!
        Me.DS_ENTIDADE.HeaderText = "Entidade"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        '
        'DT_CADASTRO
        '
        Me.DT_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_CADASTRO.DataPropertyName = "DT_CADASTRO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.NullValue = Nothing
        Me.DT_CADASTRO.DefaultCellStyle = DataGridViewCellStyle9
        Me.DT_CADASTRO.FillWeight = 77.7769!
        Me.DT_CADASTRO.HeaderText = "Dt. Alteração"
        Me.DT_CADASTRO.Name = "DT_CADASTRO"
        '
        'DS_LOGIN
        '
        Me.DS_LOGIN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOGIN.DataPropertyName = "DS_LOGIN"
        Me.DS_LOGIN.HeaderText = "Usuário"
        Me.DS_LOGIN.Name = "DS_LOGIN"
        Me.DS_LOGIN.Width = 175
        '
        'VL_LIMITE_ANTERIOR
        '
        Me.VL_LIMITE_ANTERIOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ANTERIOR.DataPropertyName = "VL_LIMITE_ANTERIOR"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ANTERIOR.DefaultCellStyle = DataGridViewCellStyle10
        Me.VL_LIMITE_ANTERIOR.HeaderText = "Vl. Limite Anterior"
        Me.VL_LIMITE_ANTERIOR.Name = "VL_LIMITE_ANTERIOR"
        Me.VL_LIMITE_ANTERIOR.Width = 150
        '
        'VL_LIMITE_ATUAL
        '
        Me.VL_LIMITE_ATUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ATUAL.DataPropertyName = "VL_LIMITE_ATUAL"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ATUAL.DefaultCellStyle = DataGridViewCellStyle11
        Me.VL_LIMITE_ATUAL.HeaderText = "Vl. Limite Atual"
        Me.VL_LIMITE_ATUAL.Name = "VL_LIMITE_ATUAL"
        Me.VL_LIMITE_ATUAL.Width = 150
        '
        'Tab_Garantia
        '
        Me.Tab_Garantia.Controls.Add(Me.dgv_Garantia)
        Me.Tab_Garantia.Controls.Add(Me.Panel6)
        Me.Tab_Garantia.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Garantia.Name = "Tab_Garantia"
        Me.Tab_Garantia.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_Garantia.Size = New System.Drawing.Size(1028, 531)
        Me.Tab_Garantia.TabIndex = 17
        Me.Tab_Garantia.Text = "Garantias"
        Me.Tab_Garantia.UseVisualStyleBackColor = True
        '
        'dgv_Garantia
        '
        Me.dgv_Garantia.AllowUserToAddRows = False
        Me.dgv_Garantia.AllowUserToDeleteRows = False
        Me.dgv_Garantia.AllowUserToOrderColumns = True
        Me.dgv_Garantia.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Garantia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Garantia.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_GARANTIA, Me.DS_GARANTIA_TIPO, Me.DS_GARANTIA_OBS, Me.VL_GARANTIA, Me.BTN_EXCLUIR_GARANTIA, Me.CD_ID_GARANTIA})
        Me.dgv_Garantia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Garantia.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Garantia.Location = New System.Drawing.Point(3, 170)
        Me.dgv_Garantia.Name = "dgv_Garantia"
        Me.dgv_Garantia.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Garantia.Size = New System.Drawing.Size(1022, 358)
        Me.dgv_Garantia.TabIndex = 0
        '
        'DS_GARANTIA
        '
        Me.DS_GARANTIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_GARANTIA.DataPropertyName = "DS_GARANTIA"
        Me.DS_GARANTIA.HeaderText = "Garantia"
        Me.DS_GARANTIA.Name = "DS_GARANTIA"
        '
        'DS_GARANTIA_TIPO
        '
        Me.DS_GARANTIA_TIPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_GARANTIA_TIPO.DataPropertyName = "DS_TIPO"
        Me.DS_GARANTIA_TIPO.HeaderText = "Tipo"
        Me.DS_GARANTIA_TIPO.Name = "DS_GARANTIA_TIPO"
        Me.DS_GARANTIA_TIPO.ReadOnly = True
        Me.DS_GARANTIA_TIPO.Width = 200
        '
        'DS_GARANTIA_OBS
        '
        Me.DS_GARANTIA_OBS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_GARANTIA_OBS.DataPropertyName = "DS_OBS"
        Me.DS_GARANTIA_OBS.HeaderText = "Observações"
        Me.DS_GARANTIA_OBS.Name = "DS_GARANTIA_OBS"
        '
        'VL_GARANTIA
        '
        Me.VL_GARANTIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_GARANTIA.DataPropertyName = "VL_GARANTIA"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_GARANTIA.DefaultCellStyle = DataGridViewCellStyle12
        Me.VL_GARANTIA.HeaderText = "Valor"
        Me.VL_GARANTIA.Name = "VL_GARANTIA"
        '
        'BTN_EXCLUIR_GARANTIA
        '
        Me.BTN_EXCLUIR_GARANTIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.BTN_EXCLUIR_GARANTIA.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_GARANTIA.HeaderText = ""
        Me.BTN_EXCLUIR_GARANTIA.Name = "BTN_EXCLUIR_GARANTIA"
        Me.BTN_EXCLUIR_GARANTIA.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BTN_EXCLUIR_GARANTIA.Width = 75
        '
        'CD_ID_GARANTIA
        '
        Me.CD_ID_GARANTIA.DataPropertyName = "CD_ID"
        Me.CD_ID_GARANTIA.HeaderText = "CD_ID"
        Me.CD_ID_GARANTIA.Name = "CD_ID_GARANTIA"
        Me.CD_ID_GARANTIA.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.nav_Bar_Garantia)
        Me.Panel6.Controls.Add(Me.cmb_Garantia_Tipo)
        Me.Panel6.Controls.Add(Me.Label33)
        Me.Panel6.Controls.Add(Me.txt_Garantia_OBS)
        Me.Panel6.Controls.Add(Me.Label24)
        Me.Panel6.Controls.Add(Me.txt_Garantia_Valor)
        Me.Panel6.Controls.Add(Me.Label30)
        Me.Panel6.Controls.Add(Me.txt_Garantia)
        Me.Panel6.Controls.Add(Me.Label32)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(3, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1022, 167)
        Me.Panel6.TabIndex = 110
        '
        'nav_Bar_Garantia
        '
        Me.nav_Bar_Garantia.AddNewItem = Nothing
        Me.nav_Bar_Garantia.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar_Garantia.CountItem = Me.ToolStripLabel3
        Me.nav_Bar_Garantia.DeleteItem = Nothing
        Me.nav_Bar_Garantia.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo_Garantia, Me.btn_Salvar_Garantia, Me.ToolStripSeparator12, Me.ToolStripButton11, Me.ToolStripButton12, Me.ToolStripSeparator13, Me.ToolStripTextBox3, Me.ToolStripLabel3, Me.ToolStripSeparator14, Me.ToolStripButton15, Me.ToolStripButton16, Me.lbl_IDGarantia})
        Me.nav_Bar_Garantia.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar_Garantia.MoveFirstItem = Me.ToolStripButton11
        Me.nav_Bar_Garantia.MoveLastItem = Me.ToolStripButton16
        Me.nav_Bar_Garantia.MoveNextItem = Me.ToolStripButton15
        Me.nav_Bar_Garantia.MovePreviousItem = Me.ToolStripButton12
        Me.nav_Bar_Garantia.Name = "nav_Bar_Garantia"
        Me.nav_Bar_Garantia.PositionItem = Me.ToolStripTextBox3
        Me.nav_Bar_Garantia.Size = New System.Drawing.Size(1022, 25)
        Me.nav_Bar_Garantia.TabIndex = 0
        Me.nav_Bar_Garantia.Text = "BindingNavigator1"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel3.Text = "of {0}"
        Me.ToolStripLabel3.ToolTipText = "Número Total de Registros"
        '
        'btn_Novo_Garantia
        '
        Me.btn_Novo_Garantia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo_Garantia.Image = CType(resources.GetObject("btn_Novo_Garantia.Image"), System.Drawing.Image)
        Me.btn_Novo_Garantia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo_Garantia.Name = "btn_Novo_Garantia"
        Me.btn_Novo_Garantia.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Salvar_Garantia
        '
        Me.btn_Salvar_Garantia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar_Garantia.Image = CType(resources.GetObject("btn_Salvar_Garantia.Image"), System.Drawing.Image)
        Me.btn_Salvar_Garantia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar_Garantia.Name = "btn_Salvar_Garantia"
        Me.btn_Salvar_Garantia.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton11.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton11.Text = "Mover para o início"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.Image = CType(resources.GetObject("ToolStripButton12.Image"), System.Drawing.Image)
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton12.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton12.Text = "Mover para o anterior"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox3
        '
        Me.ToolStripTextBox3.AccessibleName = "Position"
        Me.ToolStripTextBox3.AutoSize = False
        Me.ToolStripTextBox3.Name = "ToolStripTextBox3"
        Me.ToolStripTextBox3.Size = New System.Drawing.Size(58, 21)
        Me.ToolStripTextBox3.Text = "0"
        Me.ToolStripTextBox3.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox3.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton15.Image = CType(resources.GetObject("ToolStripButton15.Image"), System.Drawing.Image)
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton15.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton15.Text = "Mover para o próximo"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton16.Image = CType(resources.GetObject("ToolStripButton16.Image"), System.Drawing.Image)
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton16.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton16.Text = "Mover para o último"
        '
        'lbl_IDGarantia
        '
        Me.lbl_IDGarantia.Name = "lbl_IDGarantia"
        Me.lbl_IDGarantia.Size = New System.Drawing.Size(46, 22)
        Me.lbl_IDGarantia.Text = "Codigo"
        Me.lbl_IDGarantia.Visible = False
        '
        'cmb_Garantia_Tipo
        '
        Me.cmb_Garantia_Tipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Garantia_Tipo.FormattingEnabled = True
        Me.cmb_Garantia_Tipo.Items.AddRange(New Object() {"CASA", "VEÍCULO"})
        Me.cmb_Garantia_Tipo.Location = New System.Drawing.Point(111, 35)
        Me.cmb_Garantia_Tipo.Name = "cmb_Garantia_Tipo"
        Me.cmb_Garantia_Tipo.Size = New System.Drawing.Size(138, 21)
        Me.cmb_Garantia_Tipo.TabIndex = 1
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(68, 39)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(27, 13)
        Me.Label33.TabIndex = 252
        Me.Label33.Text = "Tipo"
        '
        'txt_Garantia_OBS
        '
        Me.txt_Garantia_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Garantia_OBS.Location = New System.Drawing.Point(111, 107)
        Me.txt_Garantia_OBS.Name = "txt_Garantia_OBS"
        Me.txt_Garantia_OBS.Size = New System.Drawing.Size(551, 21)
        Me.txt_Garantia_OBS.TabIndex = 4
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(25, 111)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 13)
        Me.Label24.TabIndex = 250
        Me.Label24.Text = "Observações"
        '
        'txt_Garantia_Valor
        '
        Me.txt_Garantia_Valor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Garantia_Valor.Location = New System.Drawing.Point(111, 83)
        Me.txt_Garantia_Valor.Name = "txt_Garantia_Valor"
        Me.txt_Garantia_Valor.Size = New System.Drawing.Size(85, 21)
        Me.txt_Garantia_Valor.TabIndex = 3
        Me.txt_Garantia_Valor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(64, 86)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(31, 13)
        Me.Label30.TabIndex = 246
        Me.Label30.Text = "Valor"
        '
        'txt_Garantia
        '
        Me.txt_Garantia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Garantia.Location = New System.Drawing.Point(111, 59)
        Me.txt_Garantia.Name = "txt_Garantia"
        Me.txt_Garantia.Size = New System.Drawing.Size(171, 21)
        Me.txt_Garantia.TabIndex = 2
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(47, 63)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(48, 13)
        Me.Label32.TabIndex = 243
        Me.Label32.Text = "Garantia"
        '
        'DS_TIPO
        '
        Me.DS_TIPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_TIPO.DataPropertyName = "DS_TIPO"
        Me.DS_TIPO.HeaderText = "Tipo"
        Me.DS_TIPO.Name = "DS_TIPO"
        Me.DS_TIPO.ReadOnly = True
        Me.DS_TIPO.Width = 200
        '
        'VL_BEM
        '
        Me.VL_BEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_BEM.DataPropertyName = "VL_BEM"
        Me.VL_BEM.HeaderText = "Valor"
        Me.VL_BEM.Name = "VL_BEM"
        Me.VL_BEM.Width = 150
        '
        'DS_ENDERECO
        '
        Me.DS_ENDERECO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENDERECO.DataPropertyName = "DS_ENDERECO"
        Me.DS_ENDERECO.HeaderText = "Endereço"
        Me.DS_ENDERECO.Name = "DS_ENDERECO"
        '
        'DS_NOME_PROPRIEDADE
        '
        Me.DS_NOME_PROPRIEDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_NOME_PROPRIEDADE.DataPropertyName = "DS_NOME_PROPRIEDADE"
        Me.DS_NOME_PROPRIEDADE.HeaderText = "Propriedade"
        Me.DS_NOME_PROPRIEDADE.Name = "DS_NOME_PROPRIEDADE"
        Me.DS_NOME_PROPRIEDADE.ReadOnly = True
        Me.DS_NOME_PROPRIEDADE.Width = 150
        '
        'DS_LOCALIDADE
        '
        Me.DS_LOCALIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOCALIDADE.DataPropertyName = "DS_LOCALIDADE"
        Me.DS_LOCALIDADE.HeaderText = "Localidade"
        Me.DS_LOCALIDADE.Name = "DS_LOCALIDADE"
        Me.DS_LOCALIDADE.ReadOnly = True
        Me.DS_LOCALIDADE.Width = 150
        '
        'DS_OBSERVACOES
        '
        Me.DS_OBSERVACOES.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBSERVACOES.DataPropertyName = "DS_OBSERVACOES"
        Me.DS_OBSERVACOES.HeaderText = "Observações"
        Me.DS_OBSERVACOES.Name = "DS_OBSERVACOES"
        Me.DS_OBSERVACOES.ReadOnly = True
        Me.DS_OBSERVACOES.Width = 150
        '
        'BTN_EXCLUIR_BEM
        '
        Me.BTN_EXCLUIR_BEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.BTN_EXCLUIR_BEM.DataPropertyName = "X_EXCLUIR"
        Me.BTN_EXCLUIR_BEM.HeaderText = ""
        Me.BTN_EXCLUIR_BEM.Name = "BTN_EXCLUIR_BEM"
        Me.BTN_EXCLUIR_BEM.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BTN_EXCLUIR_BEM.Width = 75
        '
        'CD_ID_BEM
        '
        Me.CD_ID_BEM.DataPropertyName = "CD_ID"
        Me.CD_ID_BEM.HeaderText = "CD_ID"
        Me.CD_ID_BEM.Name = "CD_ID_BEM"
        Me.CD_ID_BEM.Visible = False
        '
        'frm_Analise_Credito
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1036, 704)
        Me.Controls.Add(Me.tab_Acessos)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Analise_Credito"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Análise de Crédito"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.tab_Acessos.ResumeLayout(False)
        Me.tab_Socios.ResumeLayout(False)
        Me.tab_Socios.PerformLayout()
        CType(Me.dgv_Socios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.nav_Bar_Socios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Socios.ResumeLayout(False)
        Me.nav_Bar_Socios.PerformLayout()
        Me.tab_Bens.ResumeLayout(False)
        Me.tab_Bens.PerformLayout()
        CType(Me.dgv_Bens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.nav_Bar_Bens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Bens.ResumeLayout(False)
        Me.nav_Bar_Bens.PerformLayout()
        Me.tab_Contas.ResumeLayout(False)
        CType(Me.dgv_Contas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.nav_Bar_Contas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Contas.ResumeLayout(False)
        Me.nav_Bar_Contas.PerformLayout()
        Me.tab_Referencias.ResumeLayout(False)
        CType(Me.dgv_Referencias, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.nav_Bar_Referencias, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Referencias.ResumeLayout(False)
        Me.nav_Bar_Referencias.PerformLayout()
        Me.tab_Consultas.ResumeLayout(False)
        CType(Me.dgv_Consultas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.nav_Bar_Consultas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Consultas.ResumeLayout(False)
        Me.nav_Bar_Consultas.PerformLayout()
        Me.tab_Historicos.ResumeLayout(False)
        CType(Me.dgv_Historico_Alteracoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_Garantia.ResumeLayout(False)
        CType(Me.dgv_Garantia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.nav_Bar_Garantia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar_Garantia.ResumeLayout(False)
        Me.nav_Bar_Garantia.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
