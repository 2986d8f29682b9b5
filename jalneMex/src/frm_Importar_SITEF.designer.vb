Partial Class frm_Importar_SITEF
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_SITEF))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ExcluirDados = New System.Windows.Forms.ToolStripButton()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmb_AgruparLcto = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.gb_Diversos = New System.Windows.Forms.GroupBox()
        Me.txt_Forma_Pagamento_Diversos = New System.Windows.Forms.TextBox()
        Me.lbl_Forma_Pagamento_Diversos = New System.Windows.Forms.Label()
        Me.txt_Carteira_Diversos = New System.Windows.Forms.TextBox()
        Me.btn_Forma_Pagamento_Diversos = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btn_Carteira_Diversos = New System.Windows.Forms.Button()
        Me.lbl_Carteira_Diversos = New System.Windows.Forms.Label()
        Me.gb_Debito = New System.Windows.Forms.GroupBox()
        Me.txt_Forma_Pagamento_Debito = New System.Windows.Forms.TextBox()
        Me.lbl_Forma_Pagamento_Debito = New System.Windows.Forms.Label()
        Me.txt_Carteira_Debito = New System.Windows.Forms.TextBox()
        Me.btn_Forma_Pagamento_Debito = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btn_Carteira_Debito = New System.Windows.Forms.Button()
        Me.lbl_Carteira_Debito = New System.Windows.Forms.Label()
        Me.gb_Credito = New System.Windows.Forms.GroupBox()
        Me.txt_FormaPagamento = New System.Windows.Forms.TextBox()
        Me.lbl_FormaPagamento = New System.Windows.Forms.Label()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.btn_FormaPagamento = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.gb_Taxas = New System.Windows.Forms.GroupBox()
        Me.txt_Conta_Corrente_Diversos = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btn_Conta_Corrente_Diversos = New System.Windows.Forms.Button()
        Me.lbl_Conta_Corrente_Diversos = New System.Windows.Forms.Label()
        Me.txt_Conta_Corrente_Debito = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btn_Conta_Corrente_Debito = New System.Windows.Forms.Button()
        Me.lbl_Conta_Corrente_Debito = New System.Windows.Forms.Label()
        Me.txt_Historico_Contabil = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btn_Historico_Contabil = New System.Windows.Forms.Button()
        Me.lbl_Historico_Contabil = New System.Windows.Forms.Label()
        Me.txt_Conta_Contabil = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btn_Conta_Contabil = New System.Windows.Forms.Button()
        Me.lbl_Conta_Contabil = New System.Windows.Forms.Label()
        Me.txt_Conta_Corrente = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_Conta_Corrente = New System.Windows.Forms.Button()
        Me.lbl_Conta_Corrente = New System.Windows.Forms.Label()
        Me.cmb_GeraTaxasCaixaDiario = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gb_ExcluirDados = New System.Windows.Forms.GroupBox()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btn_ExecutarExclusao = New System.Windows.Forms.Button()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_Diversos.SuspendLayout()
        Me.gb_Debito.SuspendLayout()
        Me.gb_Credito.SuspendLayout()
        Me.gb_Taxas.SuspendLayout()
        Me.gb_ExcluirDados.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar, Me.ToolStripSeparator2, Me.btn_ExcluirDados})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(800, 25)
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
        'btn_ExcluirDados
        '
        Me.btn_ExcluirDados.CheckOnClick = True
        Me.btn_ExcluirDados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ExcluirDados.Image = CType(resources.GetObject("btn_ExcluirDados.Image"), System.Drawing.Image)
        Me.btn_ExcluirDados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ExcluirDados.Name = "btn_ExcluirDados"
        Me.btn_ExcluirDados.Size = New System.Drawing.Size(23, 22)
        Me.btn_ExcluirDados.Text = "Excluir Movimento"
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.LinkLabel1)
        Me.Panel.Controls.Add(Me.Label20)
        Me.Panel.Controls.Add(Me.cmb_AgruparLcto)
        Me.Panel.Controls.Add(Me.Label19)
        Me.Panel.Controls.Add(Me.gb_Diversos)
        Me.Panel.Controls.Add(Me.gb_Debito)
        Me.Panel.Controls.Add(Me.gb_Credito)
        Me.Panel.Controls.Add(Me.gb_Taxas)
        Me.Panel.Controls.Add(Me.txt_Cliente)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.btn_Cliente)
        Me.Panel.Controls.Add(Me.lbl_Cliente)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.Label5)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(800, 518)
        Me.Panel.TabIndex = 0
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(780, 55)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(407, 13)
        Me.LinkLabel1.TabIndex = 6
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "https://dev.softwareexpress.com.br/docs/sitef-conciliador/conciliador-retorno-3.0/"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(723, 56)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(49, 13)
        Me.Label20.TabIndex = 283
        Me.Label20.Text = "Layout:"
        '
        'cmb_AgruparLcto
        '
        Me.cmb_AgruparLcto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_AgruparLcto.FormattingEnabled = True
        Me.cmb_AgruparLcto.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_AgruparLcto.Location = New System.Drawing.Point(236, 99)
        Me.cmb_AgruparLcto.Name = "cmb_AgruparLcto"
        Me.cmb_AgruparLcto.Size = New System.Drawing.Size(84, 21)
        Me.cmb_AgruparLcto.TabIndex = 9
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(31, 102)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(184, 13)
        Me.Label19.TabIndex = 282
        Me.Label19.Text = "Agrupar Lançamentos por Data"
        '
        'gb_Diversos
        '
        Me.gb_Diversos.Controls.Add(Me.txt_Forma_Pagamento_Diversos)
        Me.gb_Diversos.Controls.Add(Me.lbl_Forma_Pagamento_Diversos)
        Me.gb_Diversos.Controls.Add(Me.txt_Carteira_Diversos)
        Me.gb_Diversos.Controls.Add(Me.btn_Forma_Pagamento_Diversos)
        Me.gb_Diversos.Controls.Add(Me.Label16)
        Me.gb_Diversos.Controls.Add(Me.Label17)
        Me.gb_Diversos.Controls.Add(Me.btn_Carteira_Diversos)
        Me.gb_Diversos.Controls.Add(Me.lbl_Carteira_Diversos)
        Me.gb_Diversos.Location = New System.Drawing.Point(12, 265)
        Me.gb_Diversos.Name = "gb_Diversos"
        Me.gb_Diversos.Size = New System.Drawing.Size(776, 74)
        Me.gb_Diversos.TabIndex = 10
        Me.gb_Diversos.TabStop = False
        Me.gb_Diversos.Text = " Lançamentos Diversos"
        '
        'txt_Forma_Pagamento_Diversos
        '
        Me.txt_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(224, 37)
        Me.txt_Forma_Pagamento_Diversos.MaxLength = 9
        Me.txt_Forma_Pagamento_Diversos.Name = "txt_Forma_Pagamento_Diversos"
        Me.txt_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Forma_Pagamento_Diversos.TabIndex = 2
        Me.txt_Forma_Pagamento_Diversos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Forma_Pagamento_Diversos
        '
        Me.lbl_Forma_Pagamento_Diversos.AutoSize = True
        Me.lbl_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(313, 41)
        Me.lbl_Forma_Pagamento_Diversos.Name = "lbl_Forma_Pagamento_Diversos"
        Me.lbl_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(136, 13)
        Me.lbl_Forma_Pagamento_Diversos.TabIndex = 291
        Me.lbl_Forma_Pagamento_Diversos.Text = "FORMA DE PAGAMENTO"
        '
        'txt_Carteira_Diversos
        '
        Me.txt_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira_Diversos.Location = New System.Drawing.Point(224, 14)
        Me.txt_Carteira_Diversos.MaxLength = 9
        Me.txt_Carteira_Diversos.Name = "txt_Carteira_Diversos"
        Me.txt_Carteira_Diversos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira_Diversos.TabIndex = 0
        Me.txt_Carteira_Diversos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Forma_Pagamento_Diversos
        '
        Me.btn_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(284, 36)
        Me.btn_Forma_Pagamento_Diversos.Name = "btn_Forma_Pagamento_Diversos"
        Me.btn_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Forma_Pagamento_Diversos.TabIndex = 3
        Me.btn_Forma_Pagamento_Diversos.Text = "..."
        Me.btn_Forma_Pagamento_Diversos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Forma_Pagamento_Diversos.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(153, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 13)
        Me.Label16.TabIndex = 292
        Me.Label16.Text = "Carteira"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(78, 41)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 13)
        Me.Label17.TabIndex = 290
        Me.Label17.Text = "Forma de Pagamento"
        '
        'btn_Carteira_Diversos
        '
        Me.btn_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira_Diversos.Location = New System.Drawing.Point(284, 13)
        Me.btn_Carteira_Diversos.Name = "btn_Carteira_Diversos"
        Me.btn_Carteira_Diversos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira_Diversos.TabIndex = 1
        Me.btn_Carteira_Diversos.TabStop = False
        Me.btn_Carteira_Diversos.Text = "..."
        Me.btn_Carteira_Diversos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira_Diversos.UseVisualStyleBackColor = True
        '
        'lbl_Carteira_Diversos
        '
        Me.lbl_Carteira_Diversos.AutoSize = True
        Me.lbl_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira_Diversos.Location = New System.Drawing.Point(313, 18)
        Me.lbl_Carteira_Diversos.Name = "lbl_Carteira_Diversos"
        Me.lbl_Carteira_Diversos.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira_Diversos.TabIndex = 293
        Me.lbl_Carteira_Diversos.Text = "CARTEIRA"
        '
        'gb_Debito
        '
        Me.gb_Debito.Controls.Add(Me.txt_Forma_Pagamento_Debito)
        Me.gb_Debito.Controls.Add(Me.lbl_Forma_Pagamento_Debito)
        Me.gb_Debito.Controls.Add(Me.txt_Carteira_Debito)
        Me.gb_Debito.Controls.Add(Me.btn_Forma_Pagamento_Debito)
        Me.gb_Debito.Controls.Add(Me.Label12)
        Me.gb_Debito.Controls.Add(Me.Label13)
        Me.gb_Debito.Controls.Add(Me.btn_Carteira_Debito)
        Me.gb_Debito.Controls.Add(Me.lbl_Carteira_Debito)
        Me.gb_Debito.Location = New System.Drawing.Point(12, 190)
        Me.gb_Debito.Name = "gb_Debito"
        Me.gb_Debito.Size = New System.Drawing.Size(776, 70)
        Me.gb_Debito.TabIndex = 9
        Me.gb_Debito.TabStop = False
        Me.gb_Debito.Text = " Lançamentos Cartão de Débito"
        '
        'txt_Forma_Pagamento_Debito
        '
        Me.txt_Forma_Pagamento_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Forma_Pagamento_Debito.Location = New System.Drawing.Point(224, 38)
        Me.txt_Forma_Pagamento_Debito.MaxLength = 9
        Me.txt_Forma_Pagamento_Debito.Name = "txt_Forma_Pagamento_Debito"
        Me.txt_Forma_Pagamento_Debito.Size = New System.Drawing.Size(60, 21)
        Me.txt_Forma_Pagamento_Debito.TabIndex = 2
        Me.txt_Forma_Pagamento_Debito.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Forma_Pagamento_Debito
        '
        Me.lbl_Forma_Pagamento_Debito.AutoSize = True
        Me.lbl_Forma_Pagamento_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Forma_Pagamento_Debito.Location = New System.Drawing.Point(313, 42)
        Me.lbl_Forma_Pagamento_Debito.Name = "lbl_Forma_Pagamento_Debito"
        Me.lbl_Forma_Pagamento_Debito.Size = New System.Drawing.Size(136, 13)
        Me.lbl_Forma_Pagamento_Debito.TabIndex = 283
        Me.lbl_Forma_Pagamento_Debito.Text = "FORMA DE PAGAMENTO"
        '
        'txt_Carteira_Debito
        '
        Me.txt_Carteira_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira_Debito.Location = New System.Drawing.Point(224, 15)
        Me.txt_Carteira_Debito.MaxLength = 9
        Me.txt_Carteira_Debito.Name = "txt_Carteira_Debito"
        Me.txt_Carteira_Debito.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira_Debito.TabIndex = 0
        Me.txt_Carteira_Debito.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Forma_Pagamento_Debito
        '
        Me.btn_Forma_Pagamento_Debito.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Forma_Pagamento_Debito.Location = New System.Drawing.Point(284, 37)
        Me.btn_Forma_Pagamento_Debito.Name = "btn_Forma_Pagamento_Debito"
        Me.btn_Forma_Pagamento_Debito.Size = New System.Drawing.Size(25, 23)
        Me.btn_Forma_Pagamento_Debito.TabIndex = 3
        Me.btn_Forma_Pagamento_Debito.Text = "..."
        Me.btn_Forma_Pagamento_Debito.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Forma_Pagamento_Debito.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(153, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 13)
        Me.Label12.TabIndex = 284
        Me.Label12.Text = "Carteira"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(78, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 13)
        Me.Label13.TabIndex = 282
        Me.Label13.Text = "Forma de Pagamento"
        '
        'btn_Carteira_Debito
        '
        Me.btn_Carteira_Debito.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira_Debito.Location = New System.Drawing.Point(284, 14)
        Me.btn_Carteira_Debito.Name = "btn_Carteira_Debito"
        Me.btn_Carteira_Debito.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira_Debito.TabIndex = 1
        Me.btn_Carteira_Debito.Text = "..."
        Me.btn_Carteira_Debito.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira_Debito.UseVisualStyleBackColor = True
        '
        'lbl_Carteira_Debito
        '
        Me.lbl_Carteira_Debito.AutoSize = True
        Me.lbl_Carteira_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira_Debito.Location = New System.Drawing.Point(313, 19)
        Me.lbl_Carteira_Debito.Name = "lbl_Carteira_Debito"
        Me.lbl_Carteira_Debito.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira_Debito.TabIndex = 285
        Me.lbl_Carteira_Debito.Text = "CARTEIRA"
        '
        'gb_Credito
        '
        Me.gb_Credito.Controls.Add(Me.txt_FormaPagamento)
        Me.gb_Credito.Controls.Add(Me.lbl_FormaPagamento)
        Me.gb_Credito.Controls.Add(Me.txt_Carteira)
        Me.gb_Credito.Controls.Add(Me.btn_FormaPagamento)
        Me.gb_Credito.Controls.Add(Me.Label7)
        Me.gb_Credito.Controls.Add(Me.Label3)
        Me.gb_Credito.Controls.Add(Me.btn_Carteira)
        Me.gb_Credito.Controls.Add(Me.lbl_Carteira)
        Me.gb_Credito.Location = New System.Drawing.Point(12, 121)
        Me.gb_Credito.Name = "gb_Credito"
        Me.gb_Credito.Size = New System.Drawing.Size(776, 64)
        Me.gb_Credito.TabIndex = 8
        Me.gb_Credito.TabStop = False
        Me.gb_Credito.Text = " Lançamentos Cartão de Crédito"
        '
        'txt_FormaPagamento
        '
        Me.txt_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FormaPagamento.Location = New System.Drawing.Point(224, 37)
        Me.txt_FormaPagamento.MaxLength = 9
        Me.txt_FormaPagamento.Name = "txt_FormaPagamento"
        Me.txt_FormaPagamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_FormaPagamento.TabIndex = 2
        Me.txt_FormaPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_FormaPagamento
        '
        Me.lbl_FormaPagamento.AutoSize = True
        Me.lbl_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FormaPagamento.Location = New System.Drawing.Point(313, 41)
        Me.lbl_FormaPagamento.Name = "lbl_FormaPagamento"
        Me.lbl_FormaPagamento.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FormaPagamento.TabIndex = 273
        Me.lbl_FormaPagamento.Text = "FORMA DE PAGAMENTO"
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(224, 14)
        Me.txt_Carteira.MaxLength = 9
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 0
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_FormaPagamento
        '
        Me.btn_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FormaPagamento.Location = New System.Drawing.Point(284, 36)
        Me.btn_FormaPagamento.Name = "btn_FormaPagamento"
        Me.btn_FormaPagamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_FormaPagamento.TabIndex = 3
        Me.btn_FormaPagamento.Text = "..."
        Me.btn_FormaPagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FormaPagamento.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(153, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 276
        Me.Label7.Text = "Carteira"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(78, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 13)
        Me.Label3.TabIndex = 272
        Me.Label3.Text = "Forma de Pagamento"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(284, 13)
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
        Me.lbl_Carteira.Location = New System.Drawing.Point(313, 18)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 277
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'gb_Taxas
        '
        Me.gb_Taxas.Controls.Add(Me.txt_Conta_Corrente_Diversos)
        Me.gb_Taxas.Controls.Add(Me.Label15)
        Me.gb_Taxas.Controls.Add(Me.btn_Conta_Corrente_Diversos)
        Me.gb_Taxas.Controls.Add(Me.lbl_Conta_Corrente_Diversos)
        Me.gb_Taxas.Controls.Add(Me.txt_Conta_Corrente_Debito)
        Me.gb_Taxas.Controls.Add(Me.Label11)
        Me.gb_Taxas.Controls.Add(Me.btn_Conta_Corrente_Debito)
        Me.gb_Taxas.Controls.Add(Me.lbl_Conta_Corrente_Debito)
        Me.gb_Taxas.Controls.Add(Me.txt_Historico_Contabil)
        Me.gb_Taxas.Controls.Add(Me.Label9)
        Me.gb_Taxas.Controls.Add(Me.btn_Historico_Contabil)
        Me.gb_Taxas.Controls.Add(Me.lbl_Historico_Contabil)
        Me.gb_Taxas.Controls.Add(Me.txt_Conta_Contabil)
        Me.gb_Taxas.Controls.Add(Me.Label10)
        Me.gb_Taxas.Controls.Add(Me.btn_Conta_Contabil)
        Me.gb_Taxas.Controls.Add(Me.lbl_Conta_Contabil)
        Me.gb_Taxas.Controls.Add(Me.txt_Conta_Corrente)
        Me.gb_Taxas.Controls.Add(Me.Label4)
        Me.gb_Taxas.Controls.Add(Me.btn_Conta_Corrente)
        Me.gb_Taxas.Controls.Add(Me.lbl_Conta_Corrente)
        Me.gb_Taxas.Controls.Add(Me.cmb_GeraTaxasCaixaDiario)
        Me.gb_Taxas.Controls.Add(Me.Label8)
        Me.gb_Taxas.Location = New System.Drawing.Point(12, 343)
        Me.gb_Taxas.Name = "gb_Taxas"
        Me.gb_Taxas.Size = New System.Drawing.Size(776, 166)
        Me.gb_Taxas.TabIndex = 11
        Me.gb_Taxas.TabStop = False
        Me.gb_Taxas.Text = " Lançamento de Taxas"
        '
        'txt_Conta_Corrente_Diversos
        '
        Me.txt_Conta_Corrente_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Corrente_Diversos.Location = New System.Drawing.Point(224, 88)
        Me.txt_Conta_Corrente_Diversos.MaxLength = 9
        Me.txt_Conta_Corrente_Diversos.Name = "txt_Conta_Corrente_Diversos"
        Me.txt_Conta_Corrente_Diversos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Corrente_Diversos.TabIndex = 5
        Me.txt_Conta_Corrente_Diversos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(61, 92)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(145, 13)
        Me.Label15.TabIndex = 299
        Me.Label15.Text = "Conta Corrente Diversos"
        '
        'btn_Conta_Corrente_Diversos
        '
        Me.btn_Conta_Corrente_Diversos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Corrente_Diversos.Location = New System.Drawing.Point(284, 87)
        Me.btn_Conta_Corrente_Diversos.Name = "btn_Conta_Corrente_Diversos"
        Me.btn_Conta_Corrente_Diversos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Conta_Corrente_Diversos.TabIndex = 6
        Me.btn_Conta_Corrente_Diversos.Text = "..."
        Me.btn_Conta_Corrente_Diversos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Corrente_Diversos.UseVisualStyleBackColor = True
        '
        'lbl_Conta_Corrente_Diversos
        '
        Me.lbl_Conta_Corrente_Diversos.AutoSize = True
        Me.lbl_Conta_Corrente_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Corrente_Diversos.Location = New System.Drawing.Point(313, 92)
        Me.lbl_Conta_Corrente_Diversos.Name = "lbl_Conta_Corrente_Diversos"
        Me.lbl_Conta_Corrente_Diversos.Size = New System.Drawing.Size(104, 13)
        Me.lbl_Conta_Corrente_Diversos.TabIndex = 300
        Me.lbl_Conta_Corrente_Diversos.Text = "CONTA CORRENTE"
        '
        'txt_Conta_Corrente_Debito
        '
        Me.txt_Conta_Corrente_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Corrente_Debito.Location = New System.Drawing.Point(224, 65)
        Me.txt_Conta_Corrente_Debito.MaxLength = 9
        Me.txt_Conta_Corrente_Debito.Name = "txt_Conta_Corrente_Debito"
        Me.txt_Conta_Corrente_Debito.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Corrente_Debito.TabIndex = 3
        Me.txt_Conta_Corrente_Debito.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(15, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(191, 13)
        Me.Label11.TabIndex = 295
        Me.Label11.Text = "Conta Corrente Cartão de Débito"
        '
        'btn_Conta_Corrente_Debito
        '
        Me.btn_Conta_Corrente_Debito.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Corrente_Debito.Location = New System.Drawing.Point(284, 64)
        Me.btn_Conta_Corrente_Debito.Name = "btn_Conta_Corrente_Debito"
        Me.btn_Conta_Corrente_Debito.Size = New System.Drawing.Size(25, 23)
        Me.btn_Conta_Corrente_Debito.TabIndex = 4
        Me.btn_Conta_Corrente_Debito.Text = "..."
        Me.btn_Conta_Corrente_Debito.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Corrente_Debito.UseVisualStyleBackColor = True
        '
        'lbl_Conta_Corrente_Debito
        '
        Me.lbl_Conta_Corrente_Debito.AutoSize = True
        Me.lbl_Conta_Corrente_Debito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Corrente_Debito.Location = New System.Drawing.Point(313, 69)
        Me.lbl_Conta_Corrente_Debito.Name = "lbl_Conta_Corrente_Debito"
        Me.lbl_Conta_Corrente_Debito.Size = New System.Drawing.Size(104, 13)
        Me.lbl_Conta_Corrente_Debito.TabIndex = 296
        Me.lbl_Conta_Corrente_Debito.Text = "CONTA CORRENTE"
        '
        'txt_Historico_Contabil
        '
        Me.txt_Historico_Contabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Historico_Contabil.Location = New System.Drawing.Point(224, 133)
        Me.txt_Historico_Contabil.MaxLength = 9
        Me.txt_Historico_Contabil.Name = "txt_Historico_Contabil"
        Me.txt_Historico_Contabil.Size = New System.Drawing.Size(60, 21)
        Me.txt_Historico_Contabil.TabIndex = 9
        Me.txt_Historico_Contabil.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(100, 137)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 291
        Me.Label9.Text = "Histórico Contábil"
        '
        'btn_Historico_Contabil
        '
        Me.btn_Historico_Contabil.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Historico_Contabil.Location = New System.Drawing.Point(284, 132)
        Me.btn_Historico_Contabil.Name = "btn_Historico_Contabil"
        Me.btn_Historico_Contabil.Size = New System.Drawing.Size(25, 23)
        Me.btn_Historico_Contabil.TabIndex = 10
        Me.btn_Historico_Contabil.Text = "..."
        Me.btn_Historico_Contabil.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Historico_Contabil.UseVisualStyleBackColor = True
        '
        'lbl_Historico_Contabil
        '
        Me.lbl_Historico_Contabil.AutoSize = True
        Me.lbl_Historico_Contabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Historico_Contabil.Location = New System.Drawing.Point(313, 137)
        Me.lbl_Historico_Contabil.Name = "lbl_Historico_Contabil"
        Me.lbl_Historico_Contabil.Size = New System.Drawing.Size(128, 13)
        Me.lbl_Historico_Contabil.TabIndex = 292
        Me.lbl_Historico_Contabil.Text = "HISTÓRICO CONTÁBIL"
        '
        'txt_Conta_Contabil
        '
        Me.txt_Conta_Contabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Contabil.Location = New System.Drawing.Point(224, 111)
        Me.txt_Conta_Contabil.MaxLength = 9
        Me.txt_Conta_Contabil.Name = "txt_Conta_Contabil"
        Me.txt_Conta_Contabil.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Contabil.TabIndex = 7
        Me.txt_Conta_Contabil.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(117, 115)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 13)
        Me.Label10.TabIndex = 287
        Me.Label10.Text = "Conta Contábil"
        '
        'btn_Conta_Contabil
        '
        Me.btn_Conta_Contabil.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Contabil.Location = New System.Drawing.Point(284, 110)
        Me.btn_Conta_Contabil.Name = "btn_Conta_Contabil"
        Me.btn_Conta_Contabil.Size = New System.Drawing.Size(25, 23)
        Me.btn_Conta_Contabil.TabIndex = 8
        Me.btn_Conta_Contabil.Text = "..."
        Me.btn_Conta_Contabil.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Contabil.UseVisualStyleBackColor = True
        '
        'lbl_Conta_Contabil
        '
        Me.lbl_Conta_Contabil.AutoSize = True
        Me.lbl_Conta_Contabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Contabil.Location = New System.Drawing.Point(313, 115)
        Me.lbl_Conta_Contabil.Name = "lbl_Conta_Contabil"
        Me.lbl_Conta_Contabil.Size = New System.Drawing.Size(102, 13)
        Me.lbl_Conta_Contabil.TabIndex = 288
        Me.lbl_Conta_Contabil.Text = "CONTA CONTÁBIL"
        '
        'txt_Conta_Corrente
        '
        Me.txt_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Corrente.Location = New System.Drawing.Point(224, 42)
        Me.txt_Conta_Corrente.MaxLength = 9
        Me.txt_Conta_Corrente.Name = "txt_Conta_Corrente"
        Me.txt_Conta_Corrente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Corrente.TabIndex = 1
        Me.txt_Conta_Corrente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(195, 13)
        Me.Label4.TabIndex = 283
        Me.Label4.Text = "Conta Corrente Cartão de Crédito"
        '
        'btn_Conta_Corrente
        '
        Me.btn_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Corrente.Location = New System.Drawing.Point(284, 41)
        Me.btn_Conta_Corrente.Name = "btn_Conta_Corrente"
        Me.btn_Conta_Corrente.Size = New System.Drawing.Size(25, 23)
        Me.btn_Conta_Corrente.TabIndex = 2
        Me.btn_Conta_Corrente.Text = "..."
        Me.btn_Conta_Corrente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Corrente.UseVisualStyleBackColor = True
        '
        'lbl_Conta_Corrente
        '
        Me.lbl_Conta_Corrente.AutoSize = True
        Me.lbl_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Corrente.Location = New System.Drawing.Point(313, 46)
        Me.lbl_Conta_Corrente.Name = "lbl_Conta_Corrente"
        Me.lbl_Conta_Corrente.Size = New System.Drawing.Size(104, 13)
        Me.lbl_Conta_Corrente.TabIndex = 284
        Me.lbl_Conta_Corrente.Text = "CONTA CORRENTE"
        '
        'cmb_GeraTaxasCaixaDiario
        '
        Me.cmb_GeraTaxasCaixaDiario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraTaxasCaixaDiario.FormattingEnabled = True
        Me.cmb_GeraTaxasCaixaDiario.Items.AddRange(New Object() {"Sim", "Não"})
        Me.cmb_GeraTaxasCaixaDiario.Location = New System.Drawing.Point(224, 19)
        Me.cmb_GeraTaxasCaixaDiario.Name = "cmb_GeraTaxasCaixaDiario"
        Me.cmb_GeraTaxasCaixaDiario.Size = New System.Drawing.Size(86, 21)
        Me.cmb_GeraTaxasCaixaDiario.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(43, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(163, 13)
        Me.Label8.TabIndex = 280
        Me.Label8.Text = "Gerar Taxas no Caixa Diário"
        '
        'txt_Cliente
        '
        Me.txt_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.Location = New System.Drawing.Point(236, 75)
        Me.txt_Cliente.MaxLength = 9
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cliente.TabIndex = 7
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(169, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 268
        Me.Label2.Text = "Cliente"
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cliente.Location = New System.Drawing.Point(296, 74)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cliente.TabIndex = 8
        Me.btn_Cliente.Text = "..."
        Me.btn_Cliente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cliente.UseVisualStyleBackColor = True
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(325, 78)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Cliente.TabIndex = 269
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(325, 9)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 257
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(296, 4)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 1
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(159, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 256
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(236, 5)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 0
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(183, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 246
        Me.Label5.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(236, 28)
        Me.txt_Filial.MaxLength = 6
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 2
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(296, 27)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 3
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(325, 32)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 247
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(690, 50)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 5
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(236, 51)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(454, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 4
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(159, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho"
        '
        'gb_ExcluirDados
        '
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtInicial)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtFinal)
        Me.gb_ExcluirDados.Controls.Add(Me.Label14)
        Me.gb_ExcluirDados.Controls.Add(Me.Label18)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ExecutarExclusao)
        Me.gb_ExcluirDados.Location = New System.Drawing.Point(12, 549)
        Me.gb_ExcluirDados.Name = "gb_ExcluirDados"
        Me.gb_ExcluirDados.Size = New System.Drawing.Size(776, 101)
        Me.gb_ExcluirDados.TabIndex = 1
        Me.gb_ExcluirDados.TabStop = False
        Me.gb_ExcluirDados.Text = "Excluir Dados"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(224, 14)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(224, 38)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(140, 42)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 13)
        Me.Label14.TabIndex = 288
        Me.Label14.Text = "Data Final"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(132, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 13)
        Me.Label18.TabIndex = 287
        Me.Label18.Text = "Data Inicial"
        '
        'btn_ExecutarExclusao
        '
        Me.btn_ExecutarExclusao.Location = New System.Drawing.Point(224, 64)
        Me.btn_ExecutarExclusao.Name = "btn_ExecutarExclusao"
        Me.btn_ExecutarExclusao.Size = New System.Drawing.Size(170, 23)
        Me.btn_ExecutarExclusao.TabIndex = 2
        Me.btn_ExecutarExclusao.Text = "Executar Exclusão dos Dados"
        Me.btn_ExecutarExclusao.UseVisualStyleBackColor = True
        '
        'frm_Importar_SITEF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 657)
        Me.Controls.Add(Me.gb_ExcluirDados)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frm_Importar_SITEF"
        Me.Tag = "9"
        Me.Text = "Importar Arquivo SITEF/Cartões"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.gb_Diversos.ResumeLayout(False)
        Me.gb_Diversos.PerformLayout()
        Me.gb_Debito.ResumeLayout(False)
        Me.gb_Debito.PerformLayout()
        Me.gb_Credito.ResumeLayout(False)
        Me.gb_Credito.PerformLayout()
        Me.gb_Taxas.ResumeLayout(False)
        Me.gb_Taxas.PerformLayout()
        Me.gb_ExcluirDados.ResumeLayout(False)
        Me.gb_ExcluirDados.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
