Partial Class frm_Exportar_Nota_Paulista
       Inherits System.Windows.Forms.Form

   'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
   'Ele pode ser modificado usando o Windows Form Designer.  
   'Não o modifique usando o editor de códigos.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Exportar_Nota_Paulista))
      Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Me.bar_Menu = New System.Windows.Forms.ToolStrip()
      Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
      Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
      Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
      Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
      Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
      Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
      Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
      Me.Panel = New System.Windows.Forms.Panel()
      Me.grp_Arquivo = New System.Windows.Forms.GroupBox()
      Me.btn_PesqArquivo = New System.Windows.Forms.Button()
      Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.grb_Filtros = New System.Windows.Forms.GroupBox()
      Me.txt_Entidade = New System.Windows.Forms.TextBox()
      Me.lbl_Entidade = New System.Windows.Forms.Label()
      Me.Label8 = New System.Windows.Forms.Label()
      Me.btn_Entidade = New System.Windows.Forms.Button()
      Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
      Me.txt_SerieNF = New System.Windows.Forms.TextBox()
      Me.Label14 = New System.Windows.Forms.Label()
      Me.btn_SerieNF = New System.Windows.Forms.Button()
      Me.Label15 = New System.Windows.Forms.Label()
      Me.lbl_SerieNF = New System.Windows.Forms.Label()
      Me.txt_Empresa = New System.Windows.Forms.TextBox()
      Me.Label10 = New System.Windows.Forms.Label()
      Me.Label6 = New System.Windows.Forms.Label()
      Me.btn_Empresa = New System.Windows.Forms.Button()
      Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
      Me.lbl_Empresa = New System.Windows.Forms.Label()
      Me.Label3 = New System.Windows.Forms.Label()
      Me.txt_Filial = New System.Windows.Forms.TextBox()
      Me.Label5 = New System.Windows.Forms.Label()
      Me.Label4 = New System.Windows.Forms.Label()
      Me.txt_DtInicial = New System.Windows.Forms.TextBox()
      Me.btn_Filial = New System.Windows.Forms.Button()
      Me.txt_DtFinal = New System.Windows.Forms.TextBox()
      Me.lbl_Filial = New System.Windows.Forms.Label()
      Me.tab_Principal = New System.Windows.Forms.TabControl()
      Me.tab_Notas = New System.Windows.Forms.TabPage()
      Me.dgv_Nota = New System.Windows.Forms.DataGridView()
      Me.CD_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DS_ORIGEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.CD_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.NR_DOCUMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.CD_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DS_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DS_CARTEIRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DS_FORMA_PAGAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.X_TRANSMITIR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
      Me.bar_Menu.SuspendLayout()
      Me.Panel.SuspendLayout()
      Me.grp_Arquivo.SuspendLayout()
      Me.grb_Filtros.SuspendLayout()
      Me.tab_Principal.SuspendLayout()
      Me.tab_Notas.SuspendLayout()
      CType(Me.dgv_Nota, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'bar_Menu
      '
      Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
      Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.btn_Pesquisar, Me.ToolStripSeparator2, Me.btn_Todos, Me.btn_Nenhum, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
      Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
      Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
      Me.bar_Menu.Name = "bar_Menu"
      Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
      Me.bar_Menu.Size = New System.Drawing.Size(842, 25)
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
      Me.btn_Executar.ToolTipText = "Executar"
      '
      'btn_Pesquisar
      '
      Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
      Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.btn_Pesquisar.Name = "btn_Pesquisar"
      Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
      Me.btn_Pesquisar.ToolTipText = "Pesquisar Notas"
      '
      'ToolStripSeparator2
      '
      Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
      Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
      '
      'btn_Todos
      '
      Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
      Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.btn_Todos.Name = "btn_Todos"
      Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
      Me.btn_Todos.ToolTipText = "Selecionar Todos"
      '
      'btn_Nenhum
      '
      Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
      Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.btn_Nenhum.Name = "btn_Nenhum"
      Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
      Me.btn_Nenhum.ToolTipText = "Desmarcar Todos"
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
      Me.ProgressBar.Visible = False
      '
      'Panel
      '
      Me.Panel.Controls.Add(Me.grp_Arquivo)
      Me.Panel.Controls.Add(Me.grb_Filtros)
      Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
      Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Panel.Location = New System.Drawing.Point(0, 25)
      Me.Panel.Name = "Panel"
      Me.Panel.Size = New System.Drawing.Size(842, 261)
      Me.Panel.TabIndex = 1
      '
      'grp_Arquivo
      '
      Me.grp_Arquivo.Controls.Add(Me.btn_PesqArquivo)
      Me.grp_Arquivo.Controls.Add(Me.txt_Caminho_Arquivo)
      Me.grp_Arquivo.Controls.Add(Me.Label1)
      Me.grp_Arquivo.Location = New System.Drawing.Point(3, 196)
      Me.grp_Arquivo.Name = "grp_Arquivo"
      Me.grp_Arquivo.Size = New System.Drawing.Size(833, 59)
      Me.grp_Arquivo.TabIndex = 1
      Me.grp_Arquivo.TabStop = False
      Me.grp_Arquivo.Text = "Arquivo"
      '
      'btn_PesqArquivo
      '
      Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btn_PesqArquivo.Location = New System.Drawing.Point(684, 19)
      Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
      Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
      Me.btn_PesqArquivo.TabIndex = 102
      Me.btn_PesqArquivo.TabStop = False
      Me.btn_PesqArquivo.Text = "..."
      Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
      Me.btn_PesqArquivo.UseVisualStyleBackColor = True
      '
      'txt_Caminho_Arquivo
      '
      Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(161, 20)
      Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
      Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(523, 21)
      Me.txt_Caminho_Arquivo.TabIndex = 101
      Me.txt_Caminho_Arquivo.Text = "c:\"
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label1.Location = New System.Drawing.Point(23, 25)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(120, 13)
      Me.Label1.TabIndex = 103
      Me.Label1.Text = "Caminho do Arquivo"
      '
      'grb_Filtros
      '
      Me.grb_Filtros.Controls.Add(Me.txt_Entidade)
      Me.grb_Filtros.Controls.Add(Me.lbl_Entidade)
      Me.grb_Filtros.Controls.Add(Me.Label8)
      Me.grb_Filtros.Controls.Add(Me.btn_Entidade)
      Me.grb_Filtros.Controls.Add(Me.txt_NrDocumento_Inicial)
      Me.grb_Filtros.Controls.Add(Me.txt_SerieNF)
      Me.grb_Filtros.Controls.Add(Me.Label14)
      Me.grb_Filtros.Controls.Add(Me.btn_SerieNF)
      Me.grb_Filtros.Controls.Add(Me.Label15)
      Me.grb_Filtros.Controls.Add(Me.lbl_SerieNF)
      Me.grb_Filtros.Controls.Add(Me.txt_Empresa)
      Me.grb_Filtros.Controls.Add(Me.Label10)
      Me.grb_Filtros.Controls.Add(Me.Label6)
      Me.grb_Filtros.Controls.Add(Me.btn_Empresa)
      Me.grb_Filtros.Controls.Add(Me.txt_NrDocumento_Final)
      Me.grb_Filtros.Controls.Add(Me.lbl_Empresa)
      Me.grb_Filtros.Controls.Add(Me.Label3)
      Me.grb_Filtros.Controls.Add(Me.txt_Filial)
      Me.grb_Filtros.Controls.Add(Me.Label5)
      Me.grb_Filtros.Controls.Add(Me.Label4)
      Me.grb_Filtros.Controls.Add(Me.txt_DtInicial)
      Me.grb_Filtros.Controls.Add(Me.btn_Filial)
      Me.grb_Filtros.Controls.Add(Me.txt_DtFinal)
      Me.grb_Filtros.Controls.Add(Me.lbl_Filial)
      Me.grb_Filtros.Location = New System.Drawing.Point(3, 3)
      Me.grb_Filtros.Name = "grb_Filtros"
      Me.grb_Filtros.Size = New System.Drawing.Size(833, 190)
      Me.grb_Filtros.TabIndex = 0
      Me.grb_Filtros.TabStop = False
      Me.grb_Filtros.Text = "Filtros"
      '
      'txt_Entidade
      '
      Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_Entidade.Location = New System.Drawing.Point(158, 110)
      Me.txt_Entidade.Name = "txt_Entidade"
      Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
      Me.txt_Entidade.TabIndex = 6
      Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'lbl_Entidade
      '
      Me.lbl_Entidade.AutoSize = True
      Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbl_Entidade.Location = New System.Drawing.Point(246, 114)
      Me.lbl_Entidade.Name = "lbl_Entidade"
      Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
      Me.lbl_Entidade.TabIndex = 182
      Me.lbl_Entidade.Text = "ENTIDADE"
      '
      'Label8
      '
      Me.Label8.AutoSize = True
      Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label8.Location = New System.Drawing.Point(87, 114)
      Me.Label8.Name = "Label8"
      Me.Label8.Size = New System.Drawing.Size(49, 13)
      Me.Label8.TabIndex = 183
      Me.Label8.Text = "Entidade"
      '
      'btn_Entidade
      '
      Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btn_Entidade.Location = New System.Drawing.Point(218, 109)
      Me.btn_Entidade.Name = "btn_Entidade"
      Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
      Me.btn_Entidade.TabIndex = 7
      Me.btn_Entidade.Text = "..."
      Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
      Me.btn_Entidade.UseVisualStyleBackColor = True
      '
      'txt_NrDocumento_Inicial
      '
      Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(158, 157)
      Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
      Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 21)
      Me.txt_NrDocumento_Inicial.TabIndex = 10
      Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'txt_SerieNF
      '
      Me.txt_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_SerieNF.Location = New System.Drawing.Point(158, 133)
      Me.txt_SerieNF.Name = "txt_SerieNF"
      Me.txt_SerieNF.Size = New System.Drawing.Size(60, 21)
      Me.txt_SerieNF.TabIndex = 8
      Me.txt_SerieNF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'Label14
      '
      Me.Label14.AutoSize = True
      Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label14.Location = New System.Drawing.Point(66, 19)
      Me.Label14.Name = "Label14"
      Me.Label14.Size = New System.Drawing.Size(71, 13)
      Me.Label14.TabIndex = 93
      Me.Label14.Text = "Data Inicial"
      '
      'btn_SerieNF
      '
      Me.btn_SerieNF.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btn_SerieNF.Location = New System.Drawing.Point(218, 132)
      Me.btn_SerieNF.Name = "btn_SerieNF"
      Me.btn_SerieNF.Size = New System.Drawing.Size(25, 23)
      Me.btn_SerieNF.TabIndex = 9
      Me.btn_SerieNF.TabStop = False
      Me.btn_SerieNF.Text = "..."
      Me.btn_SerieNF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
      Me.btn_SerieNF.UseVisualStyleBackColor = True
      '
      'Label15
      '
      Me.Label15.AutoSize = True
      Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label15.Location = New System.Drawing.Point(74, 43)
      Me.Label15.Name = "Label15"
      Me.Label15.Size = New System.Drawing.Size(63, 13)
      Me.Label15.TabIndex = 94
      Me.Label15.Text = "Data Final"
      '
      'lbl_SerieNF
      '
      Me.lbl_SerieNF.AutoSize = True
      Me.lbl_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbl_SerieNF.Location = New System.Drawing.Point(246, 137)
      Me.lbl_SerieNF.Name = "lbl_SerieNF"
      Me.lbl_SerieNF.Size = New System.Drawing.Size(114, 13)
      Me.lbl_SerieNF.TabIndex = 10
      Me.lbl_SerieNF.Text = "SERIE NOTA FISCAL"
      '
      'txt_Empresa
      '
      Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_Empresa.Location = New System.Drawing.Point(158, 63)
      Me.txt_Empresa.Name = "txt_Empresa"
      Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
      Me.txt_Empresa.TabIndex = 2
      Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'Label10
      '
      Me.Label10.AutoSize = True
      Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label10.Location = New System.Drawing.Point(51, 137)
      Me.Label10.Name = "Label10"
      Me.Label10.Size = New System.Drawing.Size(86, 13)
      Me.Label10.TabIndex = 179
      Me.Label10.Text = "Série Nota Fiscal"
      '
      'Label6
      '
      Me.Label6.AutoSize = True
      Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label6.Location = New System.Drawing.Point(81, 67)
      Me.Label6.Name = "Label6"
      Me.Label6.Size = New System.Drawing.Size(56, 13)
      Me.Label6.TabIndex = 95
      Me.Label6.Text = "Empresa"
      '
      'btn_Empresa
      '
      Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btn_Empresa.Location = New System.Drawing.Point(218, 62)
      Me.btn_Empresa.Name = "btn_Empresa"
      Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
      Me.btn_Empresa.TabIndex = 3
      Me.btn_Empresa.Text = "..."
      Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
      Me.btn_Empresa.UseVisualStyleBackColor = True
      '
      'txt_NrDocumento_Final
      '
      Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(315, 157)
      Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
      Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
      Me.txt_NrDocumento_Final.TabIndex = 11
      Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'lbl_Empresa
      '
      Me.lbl_Empresa.AutoSize = True
      Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbl_Empresa.Location = New System.Drawing.Point(246, 66)
      Me.lbl_Empresa.Name = "lbl_Empresa"
      Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
      Me.lbl_Empresa.TabIndex = 4
      Me.lbl_Empresa.Text = "EMPRESA"
      '
      'Label3
      '
      Me.Label3.AutoSize = True
      Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label3.Location = New System.Drawing.Point(276, 161)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(13, 13)
      Me.Label3.TabIndex = 12
      Me.Label3.Text = "à"
      '
      'txt_Filial
      '
      Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_Filial.Location = New System.Drawing.Point(158, 87)
      Me.txt_Filial.Name = "txt_Filial"
      Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
      Me.txt_Filial.TabIndex = 4
      Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'Label5
      '
      Me.Label5.AutoSize = True
      Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label5.Location = New System.Drawing.Point(36, 161)
      Me.Label5.Name = "Label5"
      Me.Label5.Size = New System.Drawing.Size(101, 13)
      Me.Label5.TabIndex = 105
      Me.Label5.Text = "Número Documento"
      '
      'Label4
      '
      Me.Label4.AutoSize = True
      Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label4.Location = New System.Drawing.Point(105, 91)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(32, 13)
      Me.Label4.TabIndex = 97
      Me.Label4.Text = "Filial"
      '
      'txt_DtInicial
      '
      Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_DtInicial.Location = New System.Drawing.Point(158, 15)
      Me.txt_DtInicial.Name = "txt_DtInicial"
      Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
      Me.txt_DtInicial.TabIndex = 0
      Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'btn_Filial
      '
      Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btn_Filial.Location = New System.Drawing.Point(218, 86)
      Me.btn_Filial.Name = "btn_Filial"
      Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
      Me.btn_Filial.TabIndex = 5
      Me.btn_Filial.TabStop = False
      Me.btn_Filial.Text = "..."
      Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
      Me.btn_Filial.UseVisualStyleBackColor = True
      '
      'txt_DtFinal
      '
      Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txt_DtFinal.Location = New System.Drawing.Point(158, 39)
      Me.txt_DtFinal.Name = "txt_DtFinal"
      Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
      Me.txt_DtFinal.TabIndex = 1
      Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      '
      'lbl_Filial
      '
      Me.lbl_Filial.AutoSize = True
      Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lbl_Filial.Location = New System.Drawing.Point(246, 90)
      Me.lbl_Filial.Name = "lbl_Filial"
      Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
      Me.lbl_Filial.TabIndex = 7
      Me.lbl_Filial.Text = "FILIAL"
      '
      'tab_Principal
      '
      Me.tab_Principal.Controls.Add(Me.tab_Notas)
      Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Fill
      Me.tab_Principal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.tab_Principal.Location = New System.Drawing.Point(0, 286)
      Me.tab_Principal.Name = "tab_Principal"
      Me.tab_Principal.SelectedIndex = 0
      Me.tab_Principal.Size = New System.Drawing.Size(842, 447)
      Me.tab_Principal.TabIndex = 3
      '
      'tab_Notas
      '
      Me.tab_Notas.Controls.Add(Me.dgv_Nota)
      Me.tab_Notas.Location = New System.Drawing.Point(4, 22)
      Me.tab_Notas.Name = "tab_Notas"
      Me.tab_Notas.Padding = New System.Windows.Forms.Padding(3)
      Me.tab_Notas.Size = New System.Drawing.Size(834, 421)
      Me.tab_Notas.TabIndex = 0
      Me.tab_Notas.Text = "Notas Fiscais"
      Me.tab_Notas.UseVisualStyleBackColor = True
      '
      'dgv_Nota
      '
      Me.dgv_Nota.AllowUserToAddRows = False
      Me.dgv_Nota.AllowUserToDeleteRows = False
      Me.dgv_Nota.AllowUserToOrderColumns = True
      Me.dgv_Nota.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
      Me.dgv_Nota.BackgroundColor = System.Drawing.Color.White
      Me.dgv_Nota.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_LANCAMENTO, Me.DS_ORIGEM, Me.DT_EMISSAO, Me.CD_STATUS, Me.NR_DOCUMENTO, Me.CD_CLIENTE, Me.DS_CLIENTE, Me.DS_CARTEIRA, Me.DS_FORMA_PAGAMENTO, Me.VL_TOTAL, Me.X_TRANSMITIR})
      Me.dgv_Nota.Dock = System.Windows.Forms.DockStyle.Fill
      Me.dgv_Nota.Location = New System.Drawing.Point(3, 3)
      Me.dgv_Nota.Name = "dgv_Nota"
      Me.dgv_Nota.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dgv_Nota.Size = New System.Drawing.Size(828, 415)
      Me.dgv_Nota.TabIndex = 0
      '
      'CD_LANCAMENTO
      '
      Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
      Me.CD_LANCAMENTO.HeaderText = "Cód."
      Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
      Me.CD_LANCAMENTO.ReadOnly = True
      Me.CD_LANCAMENTO.Width = 60
      '
      'DS_ORIGEM
      '
      Me.DS_ORIGEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.DS_ORIGEM.DataPropertyName = "DS_ORIGEM"
      Me.DS_ORIGEM.FillWeight = 50.0!
      Me.DS_ORIGEM.HeaderText = "Origem"
      Me.DS_ORIGEM.MaxInputLength = 3
      Me.DS_ORIGEM.Name = "DS_ORIGEM"
      Me.DS_ORIGEM.ReadOnly = True
      Me.DS_ORIGEM.ToolTipText = "Origem da Nota-Fiscal"
      Me.DS_ORIGEM.Width = 50
      '
      'DT_EMISSAO
      '
      Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
      DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle1
      Me.DT_EMISSAO.HeaderText = "Emissão"
      Me.DT_EMISSAO.Name = "DT_EMISSAO"
      Me.DT_EMISSAO.ReadOnly = True
      Me.DT_EMISSAO.Width = 80
      '
      'CD_STATUS
      '
      Me.CD_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.CD_STATUS.DataPropertyName = "CD_STATUS"
      Me.CD_STATUS.FillWeight = 50.0!
      Me.CD_STATUS.HeaderText = "Status"
      Me.CD_STATUS.MaxInputLength = 10
      Me.CD_STATUS.MinimumWidth = 10
      Me.CD_STATUS.Name = "CD_STATUS"
      Me.CD_STATUS.ReadOnly = True
      Me.CD_STATUS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.CD_STATUS.ToolTipText = "Status"
      Me.CD_STATUS.Width = 50
      '
      'NR_DOCUMENTO
      '
      Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.NR_DOCUMENTO.DataPropertyName = "NR_DOCUMENTO"
      Me.NR_DOCUMENTO.HeaderText = "Documento"
      Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
      Me.NR_DOCUMENTO.ReadOnly = True
      Me.NR_DOCUMENTO.Width = 85
      '
      'CD_CLIENTE
      '
      Me.CD_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.CD_CLIENTE.DataPropertyName = "CD_CLIENTE"
      DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.CD_CLIENTE.DefaultCellStyle = DataGridViewCellStyle2
      Me.CD_CLIENTE.HeaderText = "Cód."
      Me.CD_CLIENTE.Name = "CD_CLIENTE"
      Me.CD_CLIENTE.ReadOnly = True
      Me.CD_CLIENTE.Width = 60
      '
      'DS_CLIENTE
      '
      Me.DS_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
      Me.DS_CLIENTE.DataPropertyName = "DS_CLIENTE"
      Me.DS_CLIENTE.HeaderText = "Cliente"
      Me.DS_CLIENTE.Name = "DS_CLIENTE"
      Me.DS_CLIENTE.ReadOnly = True
      '
      'DS_CARTEIRA
      '
      Me.DS_CARTEIRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.DS_CARTEIRA.DataPropertyName = "DS_CARTEIRA"
      Me.DS_CARTEIRA.HeaderText = "Carteira"
      Me.DS_CARTEIRA.Name = "DS_CARTEIRA"
      Me.DS_CARTEIRA.ReadOnly = True
      '
      'DS_FORMA_PAGAMENTO
      '
      Me.DS_FORMA_PAGAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.DS_FORMA_PAGAMENTO.DataPropertyName = "DS_FORMA_PAGAMENTO"
      Me.DS_FORMA_PAGAMENTO.HeaderText = "Fr. Pagamento"
      Me.DS_FORMA_PAGAMENTO.Name = "DS_FORMA_PAGAMENTO"
      Me.DS_FORMA_PAGAMENTO.ReadOnly = True
      Me.DS_FORMA_PAGAMENTO.Width = 150
      '
      'VL_TOTAL
      '
      Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
      DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle3
      Me.VL_TOTAL.HeaderText = "Vl. Total"
      Me.VL_TOTAL.Name = "VL_TOTAL"
      Me.VL_TOTAL.ReadOnly = True
      '
      'X_TRANSMITIR
      '
      Me.X_TRANSMITIR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.X_TRANSMITIR.DataPropertyName = "X_TRANSMITIR"
      Me.X_TRANSMITIR.HeaderText = "Gerar"
      Me.X_TRANSMITIR.Name = "X_TRANSMITIR"
      Me.X_TRANSMITIR.Width = 75
      '
      'frm_Exportar_Nota_Paulista
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(842, 733)
      Me.Controls.Add(Me.tab_Principal)
      Me.Controls.Add(Me.Panel)
      Me.Controls.Add(Me.bar_Menu)
      Me.KeyPreview = True
      Me.Name = "frm_Exportar_Nota_Paulista"
      Me.Tag = "9"
      Me.Text = "Exportação Nota-Fiscal Paulista"
      Me.bar_Menu.ResumeLayout(False)
      Me.bar_Menu.PerformLayout()
      Me.Panel.ResumeLayout(False)
      Me.grp_Arquivo.ResumeLayout(False)
      Me.grp_Arquivo.PerformLayout()
      Me.grb_Filtros.ResumeLayout(False)
      Me.grb_Filtros.PerformLayout()
      Me.tab_Principal.ResumeLayout(False)
      Me.tab_Notas.ResumeLayout(False)
      CType(Me.dgv_Nota, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

End Class
