Partial Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Dados))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tscb_Manual = New System.Windows.Forms.ToolStripComboBox()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.lblEspecie = New System.Windows.Forms.Label()
        Me.txtEspecie = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.gb_SIS_Commerce = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Senha_FTP = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Usuario_FTP = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_URL_FTP = New System.Windows.Forms.TextBox()
        Me.gb_ContasReceber = New System.Windows.Forms.GroupBox()
        Me.cmb_IgnorarLancamentosExistentes = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LblModeloRateio = New System.Windows.Forms.Label()
        Me.lblModeloRateioInfo = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtModeloRateio = New System.Windows.Forms.TextBox()
        Me.txt_TabelaContabil = New System.Windows.Forms.TextBox()
        Me.btnModeloRateio = New System.Windows.Forms.Button()
        Me.btn_TabelaContabil = New System.Windows.Forms.Button()
        Me.lbl_TabelaContabil = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_FormaPagamento = New System.Windows.Forms.TextBox()
        Me.btn_FormaPagamento = New System.Windows.Forms.Button()
        Me.lbl_FormaPagamento = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmb_TipoArquivo = New System.Windows.Forms.ComboBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.gb_Pedidos = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmb_DesconsiderarNaturezas = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.txt_Natureza_Servicos = New System.Windows.Forms.TextBox()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Natureza_Servicos = New System.Windows.Forms.Button()
        Me.lbl_Natureza_Servicos = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Natureza_Saida = New System.Windows.Forms.TextBox()
        Me.btn_Natureza_Saida = New System.Windows.Forms.Button()
        Me.lbl_Natureza_Saida = New System.Windows.Forms.Label()
        Me.gb_Produtos = New System.Windows.Forms.GroupBox()
        Me.txt_Genero = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btn_Genero = New System.Windows.Forms.Button()
        Me.lbl_Genero = New System.Windows.Forms.Label()
        Me.txt_Tipo_Item = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btn_Tipo_Item = New System.Windows.Forms.Button()
        Me.lbl_Tipo_Item = New System.Windows.Forms.Label()
        Me.lab_SubGrupo = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.pedido_data_hora = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cliente_nome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cliente_documento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pedido_total_sub_total = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pedido_codigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pedido_erro_validacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_SIS_Commerce.SuspendLayout()
        Me.gb_ContasReceber.SuspendLayout()
        Me.gb_Pedidos.SuspendLayout()
        Me.gb_Produtos.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.tscb_Manual})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(906, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 22)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(155, 22)
        Me.ToolStripLabel1.Text = "Abrir Leiaute de Integração  "
        '
        'tscb_Manual
        '
        Me.tscb_Manual.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscb_Manual.Items.AddRange(New Object() {"PEDIDOS", "SERVIÇOS VARIÁVEIS", "CONTAS A RECEBER", "CONTAS A PAGAR", "LANÇAMENTOS DIÁRIOS", "TRANSFERÊNCIA ENTRE CONTAS", "ORDEM DE COMPRA"})
        Me.tscb_Manual.Name = "tscb_Manual"
        Me.tscb_Manual.Size = New System.Drawing.Size(155, 25)
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.lblEspecie)
        Me.Panel.Controls.Add(Me.txtEspecie)
        Me.Panel.Controls.Add(Me.btn_Confirmar)
        Me.Panel.Controls.Add(Me.gb_SIS_Commerce)
        Me.Panel.Controls.Add(Me.gb_ContasReceber)
        Me.Panel.Controls.Add(Me.Label24)
        Me.Panel.Controls.Add(Me.cmb_TipoArquivo)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.gb_Pedidos)
        Me.Panel.Controls.Add(Me.gb_Produtos)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(906, 632)
        Me.Panel.TabIndex = 1
        '
        'lblEspecie
        '
        Me.lblEspecie.AutoSize = True
        Me.lblEspecie.Location = New System.Drawing.Point(122, 87)
        Me.lblEspecie.Name = "lblEspecie"
        Me.lblEspecie.Size = New System.Drawing.Size(43, 13)
        Me.lblEspecie.TabIndex = 271
        Me.lblEspecie.Text = "Espécie"
        '
        'txtEspecie
        '
        Me.txtEspecie.BackColor = System.Drawing.SystemColors.Window
        Me.txtEspecie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEspecie.Location = New System.Drawing.Point(185, 84)
        Me.txtEspecie.MaxLength = 10
        Me.txtEspecie.Name = "txtEspecie"
        Me.txtEspecie.Size = New System.Drawing.Size(60, 21)
        Me.txtEspecie.TabIndex = 268
        Me.txtEspecie.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(606, 599)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(137, 23)
        Me.btn_Confirmar.TabIndex = 11
        Me.btn_Confirmar.Text = "Baixar Arquivos FTP"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'gb_SIS_Commerce
        '
        Me.gb_SIS_Commerce.Controls.Add(Me.Label11)
        Me.gb_SIS_Commerce.Controls.Add(Me.txt_Senha_FTP)
        Me.gb_SIS_Commerce.Controls.Add(Me.Label9)
        Me.gb_SIS_Commerce.Controls.Add(Me.txt_Usuario_FTP)
        Me.gb_SIS_Commerce.Controls.Add(Me.Label8)
        Me.gb_SIS_Commerce.Controls.Add(Me.txt_URL_FTP)
        Me.gb_SIS_Commerce.Location = New System.Drawing.Point(16, 496)
        Me.gb_SIS_Commerce.Name = "gb_SIS_Commerce"
        Me.gb_SIS_Commerce.Size = New System.Drawing.Size(727, 101)
        Me.gb_SIS_Commerce.TabIndex = 8
        Me.gb_SIS_Commerce.TabStop = False
        Me.gb_SIS_Commerce.Text = "Configuração Importação Padrão SIS e-Commerce"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(123, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(42, 13)
        Me.Label11.TabIndex = 256
        Me.Label11.Text = "Senha"
        '
        'txt_Senha_FTP
        '
        Me.txt_Senha_FTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Senha_FTP.Location = New System.Drawing.Point(173, 71)
        Me.txt_Senha_FTP.MaxLength = 50
        Me.txt_Senha_FTP.Name = "txt_Senha_FTP"
        Me.txt_Senha_FTP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_Senha_FTP.Size = New System.Drawing.Size(118, 21)
        Me.txt_Senha_FTP.TabIndex = 2
        Me.txt_Senha_FTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_Senha_FTP.UseSystemPasswordChar = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(115, 51)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(50, 13)
        Me.Label9.TabIndex = 254
        Me.Label9.Text = "Usuário"
        '
        'txt_Usuario_FTP
        '
        Me.txt_Usuario_FTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Usuario_FTP.Location = New System.Drawing.Point(173, 47)
        Me.txt_Usuario_FTP.MaxLength = 50
        Me.txt_Usuario_FTP.Name = "txt_Usuario_FTP"
        Me.txt_Usuario_FTP.Size = New System.Drawing.Size(118, 21)
        Me.txt_Usuario_FTP.TabIndex = 1
        Me.txt_Usuario_FTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(83, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(82, 13)
        Me.Label8.TabIndex = 252
        Me.Label8.Text = "Endereço FTP"
        '
        'txt_URL_FTP
        '
        Me.txt_URL_FTP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_URL_FTP.Location = New System.Drawing.Point(173, 23)
        Me.txt_URL_FTP.MaxLength = 100
        Me.txt_URL_FTP.Name = "txt_URL_FTP"
        Me.txt_URL_FTP.Size = New System.Drawing.Size(326, 21)
        Me.txt_URL_FTP.TabIndex = 0
        '
        'gb_ContasReceber
        '
        Me.gb_ContasReceber.Controls.Add(Me.cmb_IgnorarLancamentosExistentes)
        Me.gb_ContasReceber.Controls.Add(Me.Label17)
        Me.gb_ContasReceber.Controls.Add(Me.Label18)
        Me.gb_ContasReceber.Controls.Add(Me.LblModeloRateio)
        Me.gb_ContasReceber.Controls.Add(Me.lblModeloRateioInfo)
        Me.gb_ContasReceber.Controls.Add(Me.Label16)
        Me.gb_ContasReceber.Controls.Add(Me.txtModeloRateio)
        Me.gb_ContasReceber.Controls.Add(Me.txt_TabelaContabil)
        Me.gb_ContasReceber.Controls.Add(Me.btnModeloRateio)
        Me.gb_ContasReceber.Controls.Add(Me.btn_TabelaContabil)
        Me.gb_ContasReceber.Controls.Add(Me.lbl_TabelaContabil)
        Me.gb_ContasReceber.Controls.Add(Me.Label4)
        Me.gb_ContasReceber.Controls.Add(Me.txt_FormaPagamento)
        Me.gb_ContasReceber.Controls.Add(Me.btn_FormaPagamento)
        Me.gb_ContasReceber.Controls.Add(Me.lbl_FormaPagamento)
        Me.gb_ContasReceber.Controls.Add(Me.Label3)
        Me.gb_ContasReceber.Controls.Add(Me.txt_Carteira)
        Me.gb_ContasReceber.Controls.Add(Me.btn_Carteira)
        Me.gb_ContasReceber.Controls.Add(Me.lbl_Carteira)
        Me.gb_ContasReceber.Location = New System.Drawing.Point(16, 340)
        Me.gb_ContasReceber.Name = "gb_ContasReceber"
        Me.gb_ContasReceber.Size = New System.Drawing.Size(727, 150)
        Me.gb_ContasReceber.TabIndex = 7
        Me.gb_ContasReceber.TabStop = False
        Me.gb_ContasReceber.Text = "Configuração Importação Contas a Receber/Contas a Pagar"
        '
        'cmb_IgnorarLancamentosExistentes
        '
        Me.cmb_IgnorarLancamentosExistentes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_IgnorarLancamentosExistentes.FormattingEnabled = True
        Me.cmb_IgnorarLancamentosExistentes.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_IgnorarLancamentosExistentes.Location = New System.Drawing.Point(174, 114)
        Me.cmb_IgnorarLancamentosExistentes.Name = "cmb_IgnorarLancamentosExistentes"
        Me.cmb_IgnorarLancamentosExistentes.Size = New System.Drawing.Size(85, 21)
        Me.cmb_IgnorarLancamentosExistentes.TabIndex = 267
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(3, 117)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(162, 13)
        Me.Label17.TabIndex = 266
        Me.Label17.Text = "Ignorar Lançamentos Existentes"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(266, 117)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(403, 26)
        Me.Label18.TabIndex = 263
        Me.Label18.Text = "[REALIZA A IMPORTAÇÃO DE TODOS OS LANÇAMENTOS QUE ESTIVEREM " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NO ARQUIVO, INDEPENDENTE SE JÁ EXISTEM NO SISTE" & _
    "MA OU NÃO.]"
        '
        'LblModeloRateio
        '
        Me.LblModeloRateio.AutoSize = True
        Me.LblModeloRateio.Enabled = False
        Me.LblModeloRateio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblModeloRateio.Location = New System.Drawing.Point(75, 95)
        Me.LblModeloRateio.Name = "LblModeloRateio"
        Me.LblModeloRateio.Size = New System.Drawing.Size(90, 13)
        Me.LblModeloRateio.TabIndex = 262
        Me.LblModeloRateio.Text = "Modelo de Rateio"
        '
        'lblModeloRateioInfo
        '
        Me.lblModeloRateioInfo.AutoSize = True
        Me.lblModeloRateioInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModeloRateioInfo.Location = New System.Drawing.Point(268, 95)
        Me.lblModeloRateioInfo.Name = "lblModeloRateioInfo"
        Me.lblModeloRateioInfo.Size = New System.Drawing.Size(98, 13)
        Me.lblModeloRateioInfo.TabIndex = 260
        Me.lblModeloRateioInfo.Text = "MODELO RATEIO"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(84, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 13)
        Me.Label16.TabIndex = 258
        Me.Label16.Text = "Tabela Contábil"
        '
        'txtModeloRateio
        '
        Me.txtModeloRateio.Enabled = False
        Me.txtModeloRateio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtModeloRateio.Location = New System.Drawing.Point(174, 91)
        Me.txtModeloRateio.MaxLength = 6
        Me.txtModeloRateio.Name = "txtModeloRateio"
        Me.txtModeloRateio.Size = New System.Drawing.Size(60, 21)
        Me.txtModeloRateio.TabIndex = 260
        Me.txtModeloRateio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_TabelaContabil
        '
        Me.txt_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_TabelaContabil.Location = New System.Drawing.Point(174, 68)
        Me.txt_TabelaContabil.MaxLength = 6
        Me.txt_TabelaContabil.Name = "txt_TabelaContabil"
        Me.txt_TabelaContabil.Size = New System.Drawing.Size(60, 21)
        Me.txt_TabelaContabil.TabIndex = 256
        Me.txt_TabelaContabil.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnModeloRateio
        '
        Me.btnModeloRateio.Enabled = False
        Me.btnModeloRateio.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnModeloRateio.Location = New System.Drawing.Point(234, 90)
        Me.btnModeloRateio.Name = "btnModeloRateio"
        Me.btnModeloRateio.Size = New System.Drawing.Size(25, 23)
        Me.btnModeloRateio.TabIndex = 261
        Me.btnModeloRateio.Text = "..."
        Me.btnModeloRateio.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnModeloRateio.UseVisualStyleBackColor = True
        '
        'btn_TabelaContabil
        '
        Me.btn_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaContabil.Location = New System.Drawing.Point(234, 67)
        Me.btn_TabelaContabil.Name = "btn_TabelaContabil"
        Me.btn_TabelaContabil.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaContabil.TabIndex = 257
        Me.btn_TabelaContabil.Text = "..."
        Me.btn_TabelaContabil.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaContabil.UseVisualStyleBackColor = True
        '
        'lbl_TabelaContabil
        '
        Me.lbl_TabelaContabil.AutoSize = True
        Me.lbl_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TabelaContabil.Location = New System.Drawing.Point(266, 72)
        Me.lbl_TabelaContabil.Name = "lbl_TabelaContabil"
        Me.lbl_TabelaContabil.Size = New System.Drawing.Size(107, 13)
        Me.lbl_TabelaContabil.TabIndex = 259
        Me.lbl_TabelaContabil.Text = "TABELA CONTABIL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(76, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 254
        Me.Label4.Text = "Fr. Pagamento"
        '
        'txt_FormaPagamento
        '
        Me.txt_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FormaPagamento.Location = New System.Drawing.Point(174, 45)
        Me.txt_FormaPagamento.MaxLength = 6
        Me.txt_FormaPagamento.Name = "txt_FormaPagamento"
        Me.txt_FormaPagamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_FormaPagamento.TabIndex = 2
        Me.txt_FormaPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_FormaPagamento
        '
        Me.btn_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FormaPagamento.Location = New System.Drawing.Point(234, 44)
        Me.btn_FormaPagamento.Name = "btn_FormaPagamento"
        Me.btn_FormaPagamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_FormaPagamento.TabIndex = 3
        Me.btn_FormaPagamento.Text = "..."
        Me.btn_FormaPagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FormaPagamento.UseVisualStyleBackColor = True
        '
        'lbl_FormaPagamento
        '
        Me.lbl_FormaPagamento.AutoSize = True
        Me.lbl_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FormaPagamento.Location = New System.Drawing.Point(266, 49)
        Me.lbl_FormaPagamento.Name = "lbl_FormaPagamento"
        Me.lbl_FormaPagamento.Size = New System.Drawing.Size(119, 13)
        Me.lbl_FormaPagamento.TabIndex = 255
        Me.lbl_FormaPagamento.Text = "FORMA PAGAMENTO"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(112, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 250
        Me.Label3.Text = "Carteira"
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(174, 22)
        Me.txt_Carteira.MaxLength = 6
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 0
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(234, 21)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 1
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(266, 26)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 251
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(70, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(95, 13)
        Me.Label24.TabIndex = 267
        Me.Label24.Text = "Tipo do Arquivo"
        '
        'cmb_TipoArquivo
        '
        Me.cmb_TipoArquivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_TipoArquivo.FormattingEnabled = True
        Me.cmb_TipoArquivo.Items.AddRange(New Object() {"PEDIDOS", "SERVIÇOS VARIÁVEIS", "CONTAS A RECEBER", "CONTAS A PAGAR", "PEDIDOS SIS E-COMMERCE", "LANÇAMENTOS DIÁRIOS", "BLUELYNX UPLOAD - MOBILE", "CONTAS A RECEBER - RD", "CONTAS A RECEBER - FER", "TRANSFERÊNCIA ENTRE CONTAS", "ORDEM DE COMPRA"})
        Me.cmb_TipoArquivo.Location = New System.Drawing.Point(185, 13)
        Me.cmb_TipoArquivo.Name = "cmb_TipoArquivo"
        Me.cmb_TipoArquivo.Size = New System.Drawing.Size(161, 21)
        Me.cmb_TipoArquivo.TabIndex = 0
        Me.cmb_TipoArquivo.TabStop = False
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(278, 42)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 265
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(246, 37)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 2
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(109, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 264
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(185, 38)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 1
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(133, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 262
        Me.Label2.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(185, 61)
        Me.txt_Filial.MaxLength = 6
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 3
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(246, 60)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 4
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(278, 65)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 263
        Me.lbl_Filial.Text = "FILIAL"
        '
        'gb_Pedidos
        '
        Me.gb_Pedidos.Controls.Add(Me.Label15)
        Me.gb_Pedidos.Controls.Add(Me.cmb_DesconsiderarNaturezas)
        Me.gb_Pedidos.Controls.Add(Me.Label13)
        Me.gb_Pedidos.Controls.Add(Me.Label10)
        Me.gb_Pedidos.Controls.Add(Me.Label7)
        Me.gb_Pedidos.Controls.Add(Me.txt_Vendedor)
        Me.gb_Pedidos.Controls.Add(Me.btn_Vendedor)
        Me.gb_Pedidos.Controls.Add(Me.txt_Natureza_Servicos)
        Me.gb_Pedidos.Controls.Add(Me.lbl_Vendedor)
        Me.gb_Pedidos.Controls.Add(Me.btn_Natureza_Servicos)
        Me.gb_Pedidos.Controls.Add(Me.lbl_Natureza_Servicos)
        Me.gb_Pedidos.Controls.Add(Me.Label5)
        Me.gb_Pedidos.Controls.Add(Me.txt_Natureza_Saida)
        Me.gb_Pedidos.Controls.Add(Me.btn_Natureza_Saida)
        Me.gb_Pedidos.Controls.Add(Me.lbl_Natureza_Saida)
        Me.gb_Pedidos.Location = New System.Drawing.Point(16, 216)
        Me.gb_Pedidos.Name = "gb_Pedidos"
        Me.gb_Pedidos.Size = New System.Drawing.Size(727, 118)
        Me.gb_Pedidos.TabIndex = 6
        Me.gb_Pedidos.TabStop = False
        Me.gb_Pedidos.Text = "Configuração Importação Padrão Pedidos"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(264, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(298, 13)
        Me.Label15.TabIndex = 291
        Me.Label15.Text = "[ VÁLIDO APENAS PARA LEIAUTE FIXO DOS PEDIDOS]"
        '
        'cmb_DesconsiderarNaturezas
        '
        Me.cmb_DesconsiderarNaturezas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_DesconsiderarNaturezas.FormattingEnabled = True
        Me.cmb_DesconsiderarNaturezas.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_DesconsiderarNaturezas.Location = New System.Drawing.Point(169, 92)
        Me.cmb_DesconsiderarNaturezas.Name = "cmb_DesconsiderarNaturezas"
        Me.cmb_DesconsiderarNaturezas.Size = New System.Drawing.Size(85, 21)
        Me.cmb_DesconsiderarNaturezas.TabIndex = 6
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(38, 96)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(127, 13)
        Me.Label13.TabIndex = 290
        Me.Label13.Text = "Desconsiderar Naturezas"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(104, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 13)
        Me.Label10.TabIndex = 242
        Me.Label10.Text = "Vendedor"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(56, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(109, 13)
        Me.Label7.TabIndex = 254
        Me.Label7.Text = "Natureza Serviços"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(169, 68)
        Me.txt_Vendedor.MaxLength = 6
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 4
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(229, 67)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(25, 23)
        Me.btn_Vendedor.TabIndex = 5
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'txt_Natureza_Servicos
        '
        Me.txt_Natureza_Servicos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_Servicos.Location = New System.Drawing.Point(169, 44)
        Me.txt_Natureza_Servicos.MaxLength = 6
        Me.txt_Natureza_Servicos.Name = "txt_Natureza_Servicos"
        Me.txt_Natureza_Servicos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza_Servicos.TabIndex = 2
        Me.txt_Natureza_Servicos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(260, 72)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Vendedor.TabIndex = 243
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Natureza_Servicos
        '
        Me.btn_Natureza_Servicos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza_Servicos.Location = New System.Drawing.Point(229, 43)
        Me.btn_Natureza_Servicos.Name = "btn_Natureza_Servicos"
        Me.btn_Natureza_Servicos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza_Servicos.TabIndex = 3
        Me.btn_Natureza_Servicos.Text = "..."
        Me.btn_Natureza_Servicos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza_Servicos.UseVisualStyleBackColor = True
        '
        'lbl_Natureza_Servicos
        '
        Me.lbl_Natureza_Servicos.AutoSize = True
        Me.lbl_Natureza_Servicos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza_Servicos.Location = New System.Drawing.Point(261, 48)
        Me.lbl_Natureza_Servicos.Name = "lbl_Natureza_Servicos"
        Me.lbl_Natureza_Servicos.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza_Servicos.TabIndex = 255
        Me.lbl_Natureza_Servicos.Text = "NATUREZA"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(51, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(114, 13)
        Me.Label5.TabIndex = 250
        Me.Label5.Text = "Natureza Materiais"
        '
        'txt_Natureza_Saida
        '
        Me.txt_Natureza_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_Saida.Location = New System.Drawing.Point(169, 19)
        Me.txt_Natureza_Saida.MaxLength = 6
        Me.txt_Natureza_Saida.Name = "txt_Natureza_Saida"
        Me.txt_Natureza_Saida.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza_Saida.TabIndex = 0
        Me.txt_Natureza_Saida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza_Saida
        '
        Me.btn_Natureza_Saida.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza_Saida.Location = New System.Drawing.Point(229, 18)
        Me.btn_Natureza_Saida.Name = "btn_Natureza_Saida"
        Me.btn_Natureza_Saida.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza_Saida.TabIndex = 1
        Me.btn_Natureza_Saida.Text = "..."
        Me.btn_Natureza_Saida.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza_Saida.UseVisualStyleBackColor = True
        '
        'lbl_Natureza_Saida
        '
        Me.lbl_Natureza_Saida.AutoSize = True
        Me.lbl_Natureza_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza_Saida.Location = New System.Drawing.Point(261, 23)
        Me.lbl_Natureza_Saida.Name = "lbl_Natureza_Saida"
        Me.lbl_Natureza_Saida.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza_Saida.TabIndex = 251
        Me.lbl_Natureza_Saida.Text = "NATUREZA"
        '
        'gb_Produtos
        '
        Me.gb_Produtos.Controls.Add(Me.txt_Genero)
        Me.gb_Produtos.Controls.Add(Me.Label14)
        Me.gb_Produtos.Controls.Add(Me.btn_Genero)
        Me.gb_Produtos.Controls.Add(Me.lbl_Genero)
        Me.gb_Produtos.Controls.Add(Me.txt_Tipo_Item)
        Me.gb_Produtos.Controls.Add(Me.Label12)
        Me.gb_Produtos.Controls.Add(Me.btn_Tipo_Item)
        Me.gb_Produtos.Controls.Add(Me.lbl_Tipo_Item)
        Me.gb_Produtos.Controls.Add(Me.lab_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.txt_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.btn_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.lbl_SubGrupo)
        Me.gb_Produtos.Location = New System.Drawing.Point(16, 110)
        Me.gb_Produtos.Name = "gb_Produtos"
        Me.gb_Produtos.Size = New System.Drawing.Size(727, 100)
        Me.gb_Produtos.TabIndex = 5
        Me.gb_Produtos.TabStop = False
        Me.gb_Produtos.Text = "Configuração Importação Padrão dos Produtos"
        '
        'txt_Genero
        '
        Me.txt_Genero.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Genero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Genero.Location = New System.Drawing.Point(170, 72)
        Me.txt_Genero.MaxLength = 9
        Me.txt_Genero.Name = "txt_Genero"
        Me.txt_Genero.Size = New System.Drawing.Size(60, 21)
        Me.txt_Genero.TabIndex = 276
        Me.txt_Genero.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(117, 76)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 278
        Me.Label14.Text = "Gênero"
        '
        'btn_Genero
        '
        Me.btn_Genero.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Genero.Location = New System.Drawing.Point(230, 71)
        Me.btn_Genero.Name = "btn_Genero"
        Me.btn_Genero.Size = New System.Drawing.Size(25, 23)
        Me.btn_Genero.TabIndex = 277
        Me.btn_Genero.Text = "..."
        Me.btn_Genero.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Genero.UseVisualStyleBackColor = True
        '
        'lbl_Genero
        '
        Me.lbl_Genero.AutoSize = True
        Me.lbl_Genero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Genero.Location = New System.Drawing.Point(260, 76)
        Me.lbl_Genero.Name = "lbl_Genero"
        Me.lbl_Genero.Size = New System.Drawing.Size(50, 13)
        Me.lbl_Genero.TabIndex = 279
        Me.lbl_Genero.Text = "GENERO"
        '
        'txt_Tipo_Item
        '
        Me.txt_Tipo_Item.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Item.Location = New System.Drawing.Point(170, 48)
        Me.txt_Tipo_Item.MaxLength = 9
        Me.txt_Tipo_Item.Name = "txt_Tipo_Item"
        Me.txt_Tipo_Item.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Item.TabIndex = 2
        Me.txt_Tipo_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(103, 52)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 13)
        Me.Label12.TabIndex = 274
        Me.Label12.Text = "Tipo Item"
        '
        'btn_Tipo_Item
        '
        Me.btn_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Item.Location = New System.Drawing.Point(230, 47)
        Me.btn_Tipo_Item.Name = "btn_Tipo_Item"
        Me.btn_Tipo_Item.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Item.TabIndex = 3
        Me.btn_Tipo_Item.Text = "..."
        Me.btn_Tipo_Item.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Item.UseVisualStyleBackColor = True
        '
        'lbl_Tipo_Item
        '
        Me.lbl_Tipo_Item.AutoSize = True
        Me.lbl_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Item.Location = New System.Drawing.Point(261, 52)
        Me.lbl_Tipo_Item.Name = "lbl_Tipo_Item"
        Me.lbl_Tipo_Item.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Tipo_Item.TabIndex = 275
        Me.lbl_Tipo_Item.Text = "TIPO ITEM"
        '
        'lab_SubGrupo
        '
        Me.lab_SubGrupo.AutoSize = True
        Me.lab_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_SubGrupo.Location = New System.Drawing.Point(103, 28)
        Me.lab_SubGrupo.Name = "lab_SubGrupo"
        Me.lab_SubGrupo.Size = New System.Drawing.Size(62, 13)
        Me.lab_SubGrupo.TabIndex = 242
        Me.lab_SubGrupo.Text = "SubGrupo"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.BackColor = System.Drawing.SystemColors.Window
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(170, 24)
        Me.txt_SubGrupo.MaxLength = 6
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 0
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(230, 23)
        Me.btn_SubGrupo.Name = "btn_SubGrupo"
        Me.btn_SubGrupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubGrupo.TabIndex = 1
        Me.btn_SubGrupo.Text = "..."
        Me.btn_SubGrupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubGrupo.UseVisualStyleBackColor = True
        '
        'lbl_SubGrupo
        '
        Me.lbl_SubGrupo.AutoSize = True
        Me.lbl_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(261, 28)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 243
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(581, 599)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 10
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(185, 600)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(395, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 9
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(45, 603)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho do Arquivo"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TreeView)
        Me.Panel2.Controls.Add(Me.dgv_Pesquisa)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 657)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(906, 190)
        Me.Panel2.TabIndex = 3
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 0)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(906, 84)
        Me.TreeView.TabIndex = 11
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.pedido_data_hora, Me.cliente_nome, Me.cliente_documento, Me.pedido_total_sub_total, Me.pedido_codigo, Me.pedido_erro_validacao, Me.BTN_VISUALIZAR_FALHA_VALIDACAO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 90)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Pesquisa.RowTemplate.Height = 18
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(906, 100)
        Me.dgv_Pesquisa.TabIndex = 9
        Me.dgv_Pesquisa.Visible = False
        '
        'pedido_data_hora
        '
        Me.pedido_data_hora.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.pedido_data_hora.DataPropertyName = "pedido_data_hora"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Format = "d"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.pedido_data_hora.DefaultCellStyle = DataGridViewCellStyle2
        Me.pedido_data_hora.HeaderText = "Emissão"
        Me.pedido_data_hora.Name = "pedido_data_hora"
        '
        'cliente_nome
        '
        Me.cliente_nome.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.cliente_nome.DataPropertyName = "cliente_nome"
        Me.cliente_nome.HeaderText = "Cliente"
        Me.cliente_nome.Name = "cliente_nome"
        '
        'cliente_documento
        '
        Me.cliente_documento.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.cliente_documento.DataPropertyName = "cliente_documento"
        Me.cliente_documento.HeaderText = "CPF/CNPJ"
        Me.cliente_documento.Name = "cliente_documento"
        Me.cliente_documento.Width = 80
        '
        'pedido_total_sub_total
        '
        Me.pedido_total_sub_total.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.pedido_total_sub_total.DataPropertyName = "pedido_total_sub_total"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.pedido_total_sub_total.DefaultCellStyle = DataGridViewCellStyle3
        Me.pedido_total_sub_total.HeaderText = "Vl. Total Nota"
        Me.pedido_total_sub_total.Name = "pedido_total_sub_total"
        '
        'pedido_codigo
        '
        Me.pedido_codigo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.pedido_codigo.DataPropertyName = "pedido_codigo"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.pedido_codigo.DefaultCellStyle = DataGridViewCellStyle4
        Me.pedido_codigo.HeaderText = "Documento"
        Me.pedido_codigo.Name = "pedido_codigo"
        Me.pedido_codigo.Width = 80
        '
        'pedido_erro_validacao
        '
        Me.pedido_erro_validacao.DataPropertyName = "pedido_erro_validacao"
        Me.pedido_erro_validacao.HeaderText = "pedido_erro_validacao"
        Me.pedido_erro_validacao.Name = "pedido_erro_validacao"
        Me.pedido_erro_validacao.Visible = False
        '
        'BTN_VISUALIZAR_FALHA_VALIDACAO
        '
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.DataPropertyName = "BTN_VISUALIZAR_FALHA_VALIDACAO"
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.HeaderText = ""
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.Name = "BTN_VISUALIZAR_FALHA_VALIDACAO"
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.Text = "Consultar Erro"
        Me.BTN_VISUALIZAR_FALHA_VALIDACAO.Width = 80
        '
        'frm_Importar_Dados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(906, 749)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_Dados"
        Me.Tag = "9"
        Me.Text = "Importar Dados"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.gb_SIS_Commerce.ResumeLayout(False)
        Me.gb_SIS_Commerce.PerformLayout()
        Me.gb_ContasReceber.ResumeLayout(False)
        Me.gb_ContasReceber.PerformLayout()
        Me.gb_Pedidos.ResumeLayout(False)
        Me.gb_Pedidos.PerformLayout()
        Me.gb_Produtos.ResumeLayout(False)
        Me.gb_Produtos.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
