<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NFCe_Gerenciamento_Arquivo_XML
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_NFCe_Gerenciamento_Arquivo_XML))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btn_Abrir_Diretorio = New System.Windows.Forms.Button()
        Me.txt_Diretorio = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
        Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.X_GERAR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CD_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DOCUMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ORIGEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS_NFE_RETORNO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_STATUS_NFE_RETORNO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CHAVE_NFE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IM_XML = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_RECIBO_NFE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ckPDF = New System.Windows.Forms.CheckBox()
        Me.ckXML = New System.Windows.Forms.CheckBox()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(192, 38)
        Me.txt_NrDocumento_Inicial.MaxLength = 9
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Inicial.TabIndex = 2
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(303, 38)
        Me.txt_NrDocumento_Final.MaxLength = 9
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Final.TabIndex = 3
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(284, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "à"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(70, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 13)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "Número Documento"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(280, 66)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 10
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(252, 61)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade.TabIndex = 5
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(122, 66)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 100
        Me.Label7.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(192, 62)
        Me.txt_Entidade.MaxLength = 9
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 4
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(192, 14)
        Me.txt_DtInicial.MaxLength = 10
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(303, 14)
        Me.txt_DtFinal.MaxLength = 10
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(85, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(86, 13)
        Me.Label14.TabIndex = 104
        Me.Label14.Text = "Data de Emissão"
        '
        'btn_Abrir_Diretorio
        '
        Me.btn_Abrir_Diretorio.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Abrir_Diretorio.Location = New System.Drawing.Point(802, 85)
        Me.btn_Abrir_Diretorio.Name = "btn_Abrir_Diretorio"
        Me.btn_Abrir_Diretorio.Size = New System.Drawing.Size(25, 23)
        Me.btn_Abrir_Diretorio.TabIndex = 7
        Me.btn_Abrir_Diretorio.TabStop = False
        Me.btn_Abrir_Diretorio.Text = "..."
        Me.btn_Abrir_Diretorio.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Abrir_Diretorio.UseVisualStyleBackColor = True
        '
        'txt_Diretorio
        '
        Me.txt_Diretorio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Diretorio.Location = New System.Drawing.Point(192, 86)
        Me.txt_Diretorio.Name = "txt_Diretorio"
        Me.txt_Diretorio.Size = New System.Drawing.Size(610, 21)
        Me.txt_Diretorio.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(84, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "Diretório Destino"
        '
        'nav_Bar
        '
        Me.nav_Bar.AddNewItem = Nothing
        Me.nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar.CountItem = Me.ToolStripLabel1
        Me.nav_Bar.DeleteItem = Nothing
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Pesquisar, Me.btn_Executar, Me.ToolStripSeparator5, Me.btn_Ajuda, Me.btn_Informacao, Me.ToolStripSeparator4, Me.btn_Sair, Me.separador1, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripSeparator3, Me.ProgressBar, Me.btn_Nenhum, Me.btn_Todos})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton3
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton6
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton5
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton4
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(1300, 25)
        Me.nav_Bar.TabIndex = 0
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel1.Text = "of {0}"
        Me.ToolStripLabel1.ToolTipText = "Total number de items"
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.ToolTipText = "Ajuda"
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Executar.ToolTipText = "Gerar Arquivo"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.ToolTipText = "Limpar Campos"
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.ToolTipText = "Gerar Arquivo Remessa dos Titulos Selecionados"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Move first"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Move previous"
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
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(50, 21)
        Me.ToolStripTextBox1.Text = "0"
        Me.ToolStripTextBox1.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox1.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Move next"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "Move last"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(250, 22)
        Me.ProgressBar.Visible = False
        '
        'btn_Nenhum
        '
        Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
        Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nenhum.Name = "btn_Nenhum"
        Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nenhum.ToolTipText = "Desmarcar Todos os Lançamentos"
        '
        'btn_Todos
        '
        Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
        Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Todos.Name = "btn_Todos"
        Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Todos.ToolTipText = "Selecionar Todos os Lançamentos"
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.ckXML)
        Me.pnl_Principal.Controls.Add(Me.ckPDF)
        Me.pnl_Principal.Controls.Add(Me.Label8)
        Me.pnl_Principal.Controls.Add(Me.txt_DtInicial)
        Me.pnl_Principal.Controls.Add(Me.btn_Abrir_Diretorio)
        Me.pnl_Principal.Controls.Add(Me.Label2)
        Me.pnl_Principal.Controls.Add(Me.txt_NrDocumento_Final)
        Me.pnl_Principal.Controls.Add(Me.Label6)
        Me.pnl_Principal.Controls.Add(Me.txt_Diretorio)
        Me.pnl_Principal.Controls.Add(Me.txt_DtFinal)
        Me.pnl_Principal.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.pnl_Principal.Controls.Add(Me.Label1)
        Me.pnl_Principal.Controls.Add(Me.lbl_Entidade)
        Me.pnl_Principal.Controls.Add(Me.Label7)
        Me.pnl_Principal.Controls.Add(Me.btn_Entidade)
        Me.pnl_Principal.Controls.Add(Me.txt_Entidade)
        Me.pnl_Principal.Controls.Add(Me.Label14)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1300, 138)
        Me.pnl_Principal.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(284, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(13, 13)
        Me.Label8.TabIndex = 281
        Me.Label8.Text = "à"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AllowUserToOrderColumns = True
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.X_GERAR, Me.CD_LANCAMENTO, Me.CD_FILIAL, Me.NR_DOCUMENTO, Me.DS_ORIGEM, Me.DT_EMISSAO, Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.CD_STATUS_NFE_RETORNO, Me.DS_STATUS_NFE_RETORNO, Me.NR_CHAVE_NFE, Me.VL_TOTAL, Me.CD_ID, Me.IM_XML, Me.NR_RECIBO_NFE})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 163)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1300, 528)
        Me.dgv_Pesquisa.TabIndex = 1
        '
        'X_GERAR
        '
        Me.X_GERAR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_GERAR.DataPropertyName = "X_GERAR"
        Me.X_GERAR.HeaderText = "Gerar"
        Me.X_GERAR.Name = "X_GERAR"
        Me.X_GERAR.Width = 50
        '
        'CD_LANCAMENTO
        '
        Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.HeaderText = "Cód."
        Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.ReadOnly = True
        Me.CD_LANCAMENTO.Width = 70
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL.DefaultCellStyle = DataGridViewCellStyle8
        Me.CD_FILIAL.HeaderText = "Filial"
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.ReadOnly = True
        Me.CD_FILIAL.Width = 45
        '
        'NR_DOCUMENTO
        '
        Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO.DataPropertyName = "NR_DOCUMENTO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_DOCUMENTO.DefaultCellStyle = DataGridViewCellStyle9
        Me.NR_DOCUMENTO.HeaderText = "Documento"
        Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.ReadOnly = True
        Me.NR_DOCUMENTO.Width = 75
        '
        'DS_ORIGEM
        '
        Me.DS_ORIGEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ORIGEM.DataPropertyName = "DS_ORIGEM"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_ORIGEM.DefaultCellStyle = DataGridViewCellStyle10
        Me.DS_ORIGEM.HeaderText = "Origem"
        Me.DS_ORIGEM.Name = "DS_ORIGEM"
        Me.DS_ORIGEM.ReadOnly = True
        Me.DS_ORIGEM.Width = 55
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle11
        Me.DT_EMISSAO.HeaderText = "Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        Me.DT_EMISSAO.ReadOnly = True
        Me.DT_EMISSAO.Width = 70
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle12
        Me.CD_ENTIDADE.HeaderText = "Cód."
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.Width = 60
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        Me.DS_ENTIDADE.HeaderText = "Cliente"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        Me.DS_ENTIDADE.ReadOnly = True
        '
        'CD_STATUS_NFE_RETORNO
        '
        Me.CD_STATUS_NFE_RETORNO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS_NFE_RETORNO.DataPropertyName = "CD_STATUS_NFE_RETORNO"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS_NFE_RETORNO.DefaultCellStyle = DataGridViewCellStyle13
        Me.CD_STATUS_NFE_RETORNO.HeaderText = "ST"
        Me.CD_STATUS_NFE_RETORNO.Name = "CD_STATUS_NFE_RETORNO"
        Me.CD_STATUS_NFE_RETORNO.ReadOnly = True
        Me.CD_STATUS_NFE_RETORNO.Width = 30
        '
        'DS_STATUS_NFE_RETORNO
        '
        Me.DS_STATUS_NFE_RETORNO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_STATUS_NFE_RETORNO.DataPropertyName = "DS_STATUS_NFE_RETORNO"
        Me.DS_STATUS_NFE_RETORNO.HeaderText = "Status NFe"
        Me.DS_STATUS_NFE_RETORNO.Name = "DS_STATUS_NFE_RETORNO"
        Me.DS_STATUS_NFE_RETORNO.ReadOnly = True
        Me.DS_STATUS_NFE_RETORNO.Width = 200
        '
        'NR_CHAVE_NFE
        '
        Me.NR_CHAVE_NFE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CHAVE_NFE.DataPropertyName = "NR_CHAVE_NFE"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_CHAVE_NFE.DefaultCellStyle = DataGridViewCellStyle14
        Me.NR_CHAVE_NFE.HeaderText = "Chave NF-e"
        Me.NR_CHAVE_NFE.Name = "NR_CHAVE_NFE"
        Me.NR_CHAVE_NFE.ReadOnly = True
        Me.NR_CHAVE_NFE.Width = 275
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle15
        Me.VL_TOTAL.HeaderText = "Vl. Total Nota"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        Me.VL_TOTAL.ReadOnly = True
        Me.VL_TOTAL.Width = 150
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 64
        '
        'IM_XML
        '
        Me.IM_XML.DataPropertyName = "IM_XML"
        Me.IM_XML.HeaderText = "IM_XML"
        Me.IM_XML.Name = "IM_XML"
        Me.IM_XML.Visible = False
        Me.IM_XML.Width = 72
        '
        'NR_RECIBO_NFE
        '
        Me.NR_RECIBO_NFE.DataPropertyName = "NR_RECIBO_NFE"
        Me.NR_RECIBO_NFE.HeaderText = "NR_RECIBO_NFE"
        Me.NR_RECIBO_NFE.Name = "NR_RECIBO_NFE"
        Me.NR_RECIBO_NFE.Visible = False
        Me.NR_RECIBO_NFE.Width = 121
        '
        'ckPDF
        '
        Me.ckPDF.AutoSize = True
        Me.ckPDF.Checked = True
        Me.ckPDF.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckPDF.Location = New System.Drawing.Point(303, 113)
        Me.ckPDF.Name = "ckPDF"
        Me.ckPDF.Size = New System.Drawing.Size(75, 17)
        Me.ckPDF.TabIndex = 282
        Me.ckPDF.Text = "Gerar PDF"
        Me.ckPDF.UseVisualStyleBackColor = True
        '
        'ckXML
        '
        Me.ckXML.AutoSize = True
        Me.ckXML.Checked = True
        Me.ckXML.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckXML.Location = New System.Drawing.Point(192, 113)
        Me.ckXML.Name = "ckXML"
        Me.ckXML.Size = New System.Drawing.Size(75, 17)
        Me.ckXML.TabIndex = 282
        Me.ckXML.Text = "Gerar XML"
        Me.ckXML.UseVisualStyleBackColor = True
        '
        'frm_NFCe_Gerenciamento_Arquivo_XML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1300, 691)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_NFCe_Gerenciamento_Arquivo_XML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "7"
        Me.Text = "Gerenciamento de Arquivo NFC-e"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txt_Diretorio As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_Abrir_Diretorio As System.Windows.Forms.Button
    Friend WithEvents nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Informacao As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btn_Nenhum As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Todos As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents X_GERAR As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CD_LANCAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_FILIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_DOCUMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ORIGEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS_NFE_RETORNO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_STATUS_NFE_RETORNO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_CHAVE_NFE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IM_XML As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_RECIBO_NFE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckPDF As System.Windows.Forms.CheckBox
    Friend WithEvents ckXML As System.Windows.Forms.CheckBox
End Class
