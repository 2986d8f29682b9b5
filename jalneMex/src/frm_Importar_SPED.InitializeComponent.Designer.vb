Partial Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_SPED))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txt_Forma_Pagamento_Diversos = New System.Windows.Forms.TextBox()
        Me.lbl_Forma_Pagamento_Diversos = New System.Windows.Forms.Label()
        Me.txt_Carteira_Diversos = New System.Windows.Forms.TextBox()
        Me.btn_Forma_Pagamento_Diversos = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btn_Carteira_Diversos = New System.Windows.Forms.Button()
        Me.lbl_Carteira_Diversos = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Natureza_Saida = New System.Windows.Forms.TextBox()
        Me.btn_Natureza_Saida = New System.Windows.Forms.Button()
        Me.lbl_Natureza_Saida = New System.Windows.Forms.Label()
        Me.gb_NFEntrada = New System.Windows.Forms.GroupBox()
        Me.txt_FormaPagamento = New System.Windows.Forms.TextBox()
        Me.lbl_FormaPagamento = New System.Windows.Forms.Label()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.btn_FormaPagamento = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Tpo_Documento = New System.Windows.Forms.TextBox()
        Me.btn_Tpo_Documento = New System.Windows.Forms.Button()
        Me.lbl_Tpo_Documento = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Natureza = New System.Windows.Forms.TextBox()
        Me.btn_Natureza = New System.Windows.Forms.Button()
        Me.lbl_Natureza = New System.Windows.Forms.Label()
        Me.gb_Produtos = New System.Windows.Forms.GroupBox()
        Me.cmb_CodIdentificacao = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lab_SubGrupo = New System.Windows.Forms.Label()
        Me.lbl_Genero = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.btn_Genero = New System.Windows.Forms.Button()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Genero = New System.Windows.Forms.TextBox()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gb_NFEntrada.SuspendLayout()
        Me.gb_Produtos.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(799, 25)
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
        'Panel
        '
        Me.Panel.Controls.Add(Me.GroupBox1)
        Me.Panel.Controls.Add(Me.gb_NFEntrada)
        Me.Panel.Controls.Add(Me.gb_Produtos)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(799, 436)
        Me.Panel.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txt_Forma_Pagamento_Diversos)
        Me.GroupBox1.Controls.Add(Me.lbl_Forma_Pagamento_Diversos)
        Me.GroupBox1.Controls.Add(Me.txt_Carteira_Diversos)
        Me.GroupBox1.Controls.Add(Me.btn_Forma_Pagamento_Diversos)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.btn_Carteira_Diversos)
        Me.GroupBox1.Controls.Add(Me.lbl_Carteira_Diversos)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txt_Natureza_Saida)
        Me.GroupBox1.Controls.Add(Me.btn_Natureza_Saida)
        Me.GroupBox1.Controls.Add(Me.lbl_Natureza_Saida)
        Me.GroupBox1.Location = New System.Drawing.Point(54, 295)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(733, 122)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Configuração Padrão Notas de Saída"
        '
        'txt_Forma_Pagamento_Diversos
        '
        Me.txt_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(228, 70)
        Me.txt_Forma_Pagamento_Diversos.MaxLength = 9
        Me.txt_Forma_Pagamento_Diversos.Name = "txt_Forma_Pagamento_Diversos"
        Me.txt_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Forma_Pagamento_Diversos.TabIndex = 4
        Me.txt_Forma_Pagamento_Diversos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Forma_Pagamento_Diversos
        '
        Me.lbl_Forma_Pagamento_Diversos.AutoSize = True
        Me.lbl_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(317, 74)
        Me.lbl_Forma_Pagamento_Diversos.Name = "lbl_Forma_Pagamento_Diversos"
        Me.lbl_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(136, 13)
        Me.lbl_Forma_Pagamento_Diversos.TabIndex = 299
        Me.lbl_Forma_Pagamento_Diversos.Text = "FORMA DE PAGAMENTO"
        '
        'txt_Carteira_Diversos
        '
        Me.txt_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira_Diversos.Location = New System.Drawing.Point(228, 47)
        Me.txt_Carteira_Diversos.MaxLength = 9
        Me.txt_Carteira_Diversos.Name = "txt_Carteira_Diversos"
        Me.txt_Carteira_Diversos.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira_Diversos.TabIndex = 2
        Me.txt_Carteira_Diversos.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Forma_Pagamento_Diversos
        '
        Me.btn_Forma_Pagamento_Diversos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Forma_Pagamento_Diversos.Location = New System.Drawing.Point(288, 69)
        Me.btn_Forma_Pagamento_Diversos.Name = "btn_Forma_Pagamento_Diversos"
        Me.btn_Forma_Pagamento_Diversos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Forma_Pagamento_Diversos.TabIndex = 5
        Me.btn_Forma_Pagamento_Diversos.Text = "..."
        Me.btn_Forma_Pagamento_Diversos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Forma_Pagamento_Diversos.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(154, 51)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 13)
        Me.Label16.TabIndex = 300
        Me.Label16.Text = "Carteira"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(79, 74)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 13)
        Me.Label17.TabIndex = 298
        Me.Label17.Text = "Forma de Pagamento"
        '
        'btn_Carteira_Diversos
        '
        Me.btn_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira_Diversos.Location = New System.Drawing.Point(288, 46)
        Me.btn_Carteira_Diversos.Name = "btn_Carteira_Diversos"
        Me.btn_Carteira_Diversos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira_Diversos.TabIndex = 3
        Me.btn_Carteira_Diversos.TabStop = False
        Me.btn_Carteira_Diversos.Text = "..."
        Me.btn_Carteira_Diversos.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira_Diversos.UseVisualStyleBackColor = True
        '
        'lbl_Carteira_Diversos
        '
        Me.lbl_Carteira_Diversos.AutoSize = True
        Me.lbl_Carteira_Diversos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira_Diversos.Location = New System.Drawing.Point(317, 51)
        Me.lbl_Carteira_Diversos.Name = "lbl_Carteira_Diversos"
        Me.lbl_Carteira_Diversos.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira_Diversos.TabIndex = 301
        Me.lbl_Carteira_Diversos.Text = "CARTEIRA"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(149, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 250
        Me.Label5.Text = "Natureza"
        '
        'txt_Natureza_Saida
        '
        Me.txt_Natureza_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_Saida.Location = New System.Drawing.Point(228, 23)
        Me.txt_Natureza_Saida.MaxLength = 6
        Me.txt_Natureza_Saida.Name = "txt_Natureza_Saida"
        Me.txt_Natureza_Saida.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza_Saida.TabIndex = 0
        Me.txt_Natureza_Saida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza_Saida
        '
        Me.btn_Natureza_Saida.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza_Saida.Location = New System.Drawing.Point(288, 22)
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
        Me.lbl_Natureza_Saida.Location = New System.Drawing.Point(317, 27)
        Me.lbl_Natureza_Saida.Name = "lbl_Natureza_Saida"
        Me.lbl_Natureza_Saida.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza_Saida.TabIndex = 251
        Me.lbl_Natureza_Saida.Text = "NATUREZA"
        '
        'gb_NFEntrada
        '
        Me.gb_NFEntrada.Controls.Add(Me.txt_FormaPagamento)
        Me.gb_NFEntrada.Controls.Add(Me.lbl_FormaPagamento)
        Me.gb_NFEntrada.Controls.Add(Me.txt_Carteira)
        Me.gb_NFEntrada.Controls.Add(Me.btn_FormaPagamento)
        Me.gb_NFEntrada.Controls.Add(Me.Label7)
        Me.gb_NFEntrada.Controls.Add(Me.Label6)
        Me.gb_NFEntrada.Controls.Add(Me.btn_Carteira)
        Me.gb_NFEntrada.Controls.Add(Me.lbl_Carteira)
        Me.gb_NFEntrada.Controls.Add(Me.Label2)
        Me.gb_NFEntrada.Controls.Add(Me.txt_Tpo_Documento)
        Me.gb_NFEntrada.Controls.Add(Me.btn_Tpo_Documento)
        Me.gb_NFEntrada.Controls.Add(Me.lbl_Tpo_Documento)
        Me.gb_NFEntrada.Controls.Add(Me.Label3)
        Me.gb_NFEntrada.Controls.Add(Me.txt_Natureza)
        Me.gb_NFEntrada.Controls.Add(Me.btn_Natureza)
        Me.gb_NFEntrada.Controls.Add(Me.lbl_Natureza)
        Me.gb_NFEntrada.Location = New System.Drawing.Point(56, 160)
        Me.gb_NFEntrada.Name = "gb_NFEntrada"
        Me.gb_NFEntrada.Size = New System.Drawing.Size(731, 129)
        Me.gb_NFEntrada.TabIndex = 2
        Me.gb_NFEntrada.TabStop = False
        Me.gb_NFEntrada.Text = "Configuração Padrão Notas de Entrada"
        '
        'txt_FormaPagamento
        '
        Me.txt_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FormaPagamento.Location = New System.Drawing.Point(226, 90)
        Me.txt_FormaPagamento.MaxLength = 9
        Me.txt_FormaPagamento.Name = "txt_FormaPagamento"
        Me.txt_FormaPagamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_FormaPagamento.TabIndex = 6
        Me.txt_FormaPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_FormaPagamento
        '
        Me.lbl_FormaPagamento.AutoSize = True
        Me.lbl_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FormaPagamento.Location = New System.Drawing.Point(317, 94)
        Me.lbl_FormaPagamento.Name = "lbl_FormaPagamento"
        Me.lbl_FormaPagamento.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FormaPagamento.TabIndex = 283
        Me.lbl_FormaPagamento.Text = "FORMA DE PAGAMENTO"
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(226, 67)
        Me.txt_Carteira.MaxLength = 9
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 4
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_FormaPagamento
        '
        Me.btn_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FormaPagamento.Location = New System.Drawing.Point(286, 89)
        Me.btn_FormaPagamento.Name = "btn_FormaPagamento"
        Me.btn_FormaPagamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_FormaPagamento.TabIndex = 7
        Me.btn_FormaPagamento.Text = "..."
        Me.btn_FormaPagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FormaPagamento.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(152, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 284
        Me.Label7.Text = "Carteira"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(77, 94)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 13)
        Me.Label6.TabIndex = 282
        Me.Label6.Text = "Forma de Pagamento"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(286, 66)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 5
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(317, 71)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 285
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(106, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 250
        Me.Label2.Text = "Tipo Documento"
        '
        'txt_Tpo_Documento
        '
        Me.txt_Tpo_Documento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tpo_Documento.Location = New System.Drawing.Point(226, 42)
        Me.txt_Tpo_Documento.MaxLength = 6
        Me.txt_Tpo_Documento.Name = "txt_Tpo_Documento"
        Me.txt_Tpo_Documento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tpo_Documento.TabIndex = 2
        Me.txt_Tpo_Documento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Tpo_Documento
        '
        Me.btn_Tpo_Documento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tpo_Documento.Location = New System.Drawing.Point(286, 41)
        Me.btn_Tpo_Documento.Name = "btn_Tpo_Documento"
        Me.btn_Tpo_Documento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tpo_Documento.TabIndex = 3
        Me.btn_Tpo_Documento.Text = "..."
        Me.btn_Tpo_Documento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tpo_Documento.UseVisualStyleBackColor = True
        '
        'lbl_Tpo_Documento
        '
        Me.lbl_Tpo_Documento.AutoSize = True
        Me.lbl_Tpo_Documento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tpo_Documento.Location = New System.Drawing.Point(317, 46)
        Me.lbl_Tpo_Documento.Name = "lbl_Tpo_Documento"
        Me.lbl_Tpo_Documento.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Tpo_Documento.TabIndex = 251
        Me.lbl_Tpo_Documento.Text = "TIPO DOCUMENTO"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(147, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 246
        Me.Label3.Text = "Natureza"
        '
        'txt_Natureza
        '
        Me.txt_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza.Location = New System.Drawing.Point(226, 18)
        Me.txt_Natureza.MaxLength = 6
        Me.txt_Natureza.Name = "txt_Natureza"
        Me.txt_Natureza.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza.TabIndex = 0
        Me.txt_Natureza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza
        '
        Me.btn_Natureza.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza.Location = New System.Drawing.Point(286, 17)
        Me.btn_Natureza.Name = "btn_Natureza"
        Me.btn_Natureza.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza.TabIndex = 1
        Me.btn_Natureza.Text = "..."
        Me.btn_Natureza.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza.UseVisualStyleBackColor = True
        '
        'lbl_Natureza
        '
        Me.lbl_Natureza.AutoSize = True
        Me.lbl_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza.Location = New System.Drawing.Point(317, 22)
        Me.lbl_Natureza.Name = "lbl_Natureza"
        Me.lbl_Natureza.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza.TabIndex = 247
        Me.lbl_Natureza.Text = "NATUREZA"
        '
        'gb_Produtos
        '
        Me.gb_Produtos.Controls.Add(Me.cmb_CodIdentificacao)
        Me.gb_Produtos.Controls.Add(Me.Label19)
        Me.gb_Produtos.Controls.Add(Me.lab_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.lbl_Genero)
        Me.gb_Produtos.Controls.Add(Me.txt_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.btn_Genero)
        Me.gb_Produtos.Controls.Add(Me.btn_SubGrupo)
        Me.gb_Produtos.Controls.Add(Me.Label4)
        Me.gb_Produtos.Controls.Add(Me.txt_Genero)
        Me.gb_Produtos.Controls.Add(Me.lbl_SubGrupo)
        Me.gb_Produtos.Location = New System.Drawing.Point(56, 36)
        Me.gb_Produtos.Name = "gb_Produtos"
        Me.gb_Produtos.Size = New System.Drawing.Size(731, 118)
        Me.gb_Produtos.TabIndex = 1
        Me.gb_Produtos.TabStop = False
        Me.gb_Produtos.Text = "Configuração Padrão dos Produtos"
        '
        'cmb_CodIdentificacao
        '
        Me.cmb_CodIdentificacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_CodIdentificacao.FormattingEnabled = True
        Me.cmb_CodIdentificacao.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_CodIdentificacao.Location = New System.Drawing.Point(226, 65)
        Me.cmb_CodIdentificacao.Name = "cmb_CodIdentificacao"
        Me.cmb_CodIdentificacao.Size = New System.Drawing.Size(84, 21)
        Me.cmb_CodIdentificacao.TabIndex = 283
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(15, 69)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(190, 13)
        Me.Label19.TabIndex = 284
        Me.Label19.Text = "Importar pelo Cod. Identificação"
        '
        'lab_SubGrupo
        '
        Me.lab_SubGrupo.AutoSize = True
        Me.lab_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_SubGrupo.Location = New System.Drawing.Point(143, 20)
        Me.lab_SubGrupo.Name = "lab_SubGrupo"
        Me.lab_SubGrupo.Size = New System.Drawing.Size(62, 13)
        Me.lab_SubGrupo.TabIndex = 242
        Me.lab_SubGrupo.Text = "SubGrupo"
        '
        'lbl_Genero
        '
        Me.lbl_Genero.AutoSize = True
        Me.lbl_Genero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Genero.Location = New System.Drawing.Point(317, 44)
        Me.lbl_Genero.Name = "lbl_Genero"
        Me.lbl_Genero.Size = New System.Drawing.Size(50, 13)
        Me.lbl_Genero.TabIndex = 251
        Me.lbl_Genero.Text = "GENERO"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(226, 16)
        Me.txt_SubGrupo.MaxLength = 6
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 0
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Genero
        '
        Me.btn_Genero.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Genero.Location = New System.Drawing.Point(286, 39)
        Me.btn_Genero.Name = "btn_Genero"
        Me.btn_Genero.Size = New System.Drawing.Size(25, 23)
        Me.btn_Genero.TabIndex = 3
        Me.btn_Genero.Text = "..."
        Me.btn_Genero.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Genero.UseVisualStyleBackColor = True
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(286, 15)
        Me.btn_SubGrupo.Name = "btn_SubGrupo"
        Me.btn_SubGrupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubGrupo.TabIndex = 1
        Me.btn_SubGrupo.Text = "..."
        Me.btn_SubGrupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubGrupo.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(157, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 250
        Me.Label4.Text = "Gênero"
        '
        'txt_Genero
        '
        Me.txt_Genero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Genero.Location = New System.Drawing.Point(226, 40)
        Me.txt_Genero.MaxLength = 6
        Me.txt_Genero.Name = "txt_Genero"
        Me.txt_Genero.Size = New System.Drawing.Size(60, 21)
        Me.txt_Genero.TabIndex = 2
        Me.txt_Genero.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_SubGrupo
        '
        Me.lbl_SubGrupo.AutoSize = True
        Me.lbl_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(317, 20)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 243
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(762, 7)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 7
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(194, 9)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(562, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 0
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(53, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho do Arquivo"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 461)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(799, 55)
        Me.TreeView.TabIndex = 10
        '
        'frm_Importar_SPED
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(799, 516)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_SPED"
        Me.Tag = "9"
        Me.Text = "Importar SPED"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gb_NFEntrada.ResumeLayout(False)
        Me.gb_NFEntrada.PerformLayout()
        Me.gb_Produtos.ResumeLayout(False)
        Me.gb_Produtos.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
