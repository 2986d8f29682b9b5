<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Fechamento_Caixa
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

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Fechamento_Caixa))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Limpar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.gb_Filtro = New System.Windows.Forms.GroupBox()
        Me.txt_DtMovimento = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_DtFechamento = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tab_PreVendas = New System.Windows.Forms.TabControl()
        Me.tab_Notas_Fiscais = New System.Windows.Forms.TabPage()
        Me.dgv_Caixa_Forma_Pagamento = New System.Windows.Forms.DataGridView()
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_DETALHAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Caixa_Moeda = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnl_Valores = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_Vl_Diferenca = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_Vl_Total_Digitado = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbl_Vl_Total = New System.Windows.Forms.Label()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FORMA_PAGAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_DIGITADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.gb_Filtro.SuspendLayout()
        Me.tab_PreVendas.SuspendLayout()
        Me.tab_Notas_Fiscais.SuspendLayout()
        CType(Me.dgv_Caixa_Forma_Pagamento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Caixa_Moeda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnl_Valores.SuspendLayout()
        Me.SuspendLayout()
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(38, 22)
        Me.BindingNavigatorCountItem.Text = "de {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number de items"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 21)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BindingNavigatorPositionItem.ToolTipText = "Posição Atual"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'nav_Bar
        '
        Me.nav_Bar.AddNewItem = Nothing
        Me.nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar.CountItem = Me.ToolStripLabel1
        Me.nav_Bar.DeleteItem = Nothing
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Limpar, Me.btn_Gerar, Me.separador1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator3, Me.btn_Sair, Me.ToolStripSeparator4, Me.ToolStripSeparator5})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(1024, 25)
        Me.nav_Bar.TabIndex = 0
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel1.Text = "of {0}"
        Me.ToolStripLabel1.ToolTipText = "Total number de items"
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.ToolTipText = "Ajuda"
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.ToolTipText = "Pesquisa"
        '
        'btn_Limpar
        '
        Me.btn_Limpar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Limpar.Image = CType(resources.GetObject("btn_Limpar.Image"), System.Drawing.Image)
        Me.btn_Limpar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Limpar.Name = "btn_Limpar"
        Me.btn_Limpar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Limpar.ToolTipText = "Limpar Campos"
        '
        'btn_Gerar
        '
        Me.btn_Gerar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar.Image = CType(resources.GetObject("btn_Gerar.Image"), System.Drawing.Image)
        Me.btn_Gerar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar.Name = "btn_Gerar"
        Me.btn_Gerar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar.ToolTipText = "Gerar Fechamento de Caixa"
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Move first"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Move previous"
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
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Move next"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Move last"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        Me.btn_Sair.ToolTipText = "Fechar Janela Atual"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'gb_Filtro
        '
        Me.gb_Filtro.Controls.Add(Me.txt_DtMovimento)
        Me.gb_Filtro.Controls.Add(Me.Label1)
        Me.gb_Filtro.Controls.Add(Me.txt_DtFechamento)
        Me.gb_Filtro.Controls.Add(Me.Label14)
        Me.gb_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_Filtro.Location = New System.Drawing.Point(0, 25)
        Me.gb_Filtro.Name = "gb_Filtro"
        Me.gb_Filtro.Size = New System.Drawing.Size(1024, 72)
        Me.gb_Filtro.TabIndex = 1
        Me.gb_Filtro.TabStop = False
        Me.gb_Filtro.Text = " Filtros "
        '
        'txt_DtMovimento
        '
        Me.txt_DtMovimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtMovimento.Location = New System.Drawing.Point(139, 45)
        Me.txt_DtMovimento.Name = "txt_DtMovimento"
        Me.txt_DtMovimento.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtMovimento.TabIndex = 1
        Me.txt_DtMovimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Movimento do Dia"
        '
        'txt_DtFechamento
        '
        Me.txt_DtFechamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFechamento.Location = New System.Drawing.Point(139, 20)
        Me.txt_DtFechamento.Name = "txt_DtFechamento"
        Me.txt_DtFechamento.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFechamento.TabIndex = 0
        Me.txt_DtFechamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(124, 13)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Data do Fechamento"
        '
        'tab_PreVendas
        '
        Me.tab_PreVendas.Controls.Add(Me.tab_Notas_Fiscais)
        Me.tab_PreVendas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_PreVendas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_PreVendas.Location = New System.Drawing.Point(0, 97)
        Me.tab_PreVendas.Name = "tab_PreVendas"
        Me.tab_PreVendas.SelectedIndex = 0
        Me.tab_PreVendas.Size = New System.Drawing.Size(1024, 474)
        Me.tab_PreVendas.TabIndex = 2
        '
        'tab_Notas_Fiscais
        '
        Me.tab_Notas_Fiscais.Controls.Add(Me.dgv_Caixa_Forma_Pagamento)
        Me.tab_Notas_Fiscais.Controls.Add(Me.dgv_Caixa_Moeda)
        Me.tab_Notas_Fiscais.Controls.Add(Me.Panel1)
        Me.tab_Notas_Fiscais.Location = New System.Drawing.Point(4, 22)
        Me.tab_Notas_Fiscais.Name = "tab_Notas_Fiscais"
        Me.tab_Notas_Fiscais.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Notas_Fiscais.Size = New System.Drawing.Size(1016, 448)
        Me.tab_Notas_Fiscais.TabIndex = 0
        Me.tab_Notas_Fiscais.Text = "Fechamento de Caixa"
        Me.tab_Notas_Fiscais.UseVisualStyleBackColor = True
        '
        'dgv_Caixa_Forma_Pagamento
        '
        Me.dgv_Caixa_Forma_Pagamento.AllowUserToAddRows = False
        Me.dgv_Caixa_Forma_Pagamento.AllowUserToDeleteRows = False
        Me.dgv_Caixa_Forma_Pagamento.AllowUserToOrderColumns = True
        Me.dgv_Caixa_Forma_Pagamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Caixa_Forma_Pagamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Caixa_Forma_Pagamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_TIPO_PAGAMENTO_DETALHAMENTO, Me.DS_FORMA_PAGAMENTO_DETALHAMENTO, Me.VL_TOTAL_DETALHAMENTO, Me.VL_TOTAL_DIGITADO_DETALHAMENTO})
        Me.dgv_Caixa_Forma_Pagamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Caixa_Forma_Pagamento.Location = New System.Drawing.Point(397, 3)
        Me.dgv_Caixa_Forma_Pagamento.MultiSelect = False
        Me.dgv_Caixa_Forma_Pagamento.Name = "dgv_Caixa_Forma_Pagamento"
        Me.dgv_Caixa_Forma_Pagamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Caixa_Forma_Pagamento.Size = New System.Drawing.Size(616, 363)
        Me.dgv_Caixa_Forma_Pagamento.TabIndex = 1
        '
        'CD_TIPO_PAGAMENTO_DETALHAMENTO
        '
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO.DataPropertyName = "CD_TIPO_PAGAMENTO"
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO.HeaderText = "CD_TIPO_PAGAMENTO"
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO.Name = "CD_TIPO_PAGAMENTO_DETALHAMENTO"
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO.Visible = False
        Me.CD_TIPO_PAGAMENTO_DETALHAMENTO.Width = 157
        '
        'DS_FORMA_PAGAMENTO_DETALHAMENTO
        '
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO.DataPropertyName = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO.HeaderText = "Forma Pagamento"
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO.Name = "DS_FORMA_PAGAMENTO_DETALHAMENTO"
        Me.DS_FORMA_PAGAMENTO_DETALHAMENTO.ReadOnly = True
        '
        'VL_TOTAL_DETALHAMENTO
        '
        Me.VL_TOTAL_DETALHAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_DETALHAMENTO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_DETALHAMENTO.DefaultCellStyle = DataGridViewCellStyle1
        Me.VL_TOTAL_DETALHAMENTO.FillWeight = 125.0!
        Me.VL_TOTAL_DETALHAMENTO.HeaderText = "Valor"
        Me.VL_TOTAL_DETALHAMENTO.Name = "VL_TOTAL_DETALHAMENTO"
        Me.VL_TOTAL_DETALHAMENTO.ReadOnly = True
        Me.VL_TOTAL_DETALHAMENTO.Width = 125
        '
        'VL_TOTAL_DIGITADO_DETALHAMENTO
        '
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.DataPropertyName = "VL_TOTAL_DIGITADO"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.DefaultCellStyle = DataGridViewCellStyle2
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.FillWeight = 125.0!
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.HeaderText = "Valor Informado"
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.Name = "VL_TOTAL_DIGITADO_DETALHAMENTO"
        Me.VL_TOTAL_DIGITADO_DETALHAMENTO.Width = 125
        '
        'dgv_Caixa_Moeda
        '
        Me.dgv_Caixa_Moeda.AllowUserToAddRows = False
        Me.dgv_Caixa_Moeda.AllowUserToDeleteRows = False
        Me.dgv_Caixa_Moeda.AllowUserToOrderColumns = True
        Me.dgv_Caixa_Moeda.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Caixa_Moeda.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Caixa_Moeda.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ID, Me.DS_FORMA_PAGAMENTO, Me.NR_QUANTIDADE, Me.VL_TOTAL_DIGITADO})
        Me.dgv_Caixa_Moeda.Dock = System.Windows.Forms.DockStyle.Left
        Me.dgv_Caixa_Moeda.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Caixa_Moeda.MultiSelect = False
        Me.dgv_Caixa_Moeda.Name = "dgv_Caixa_Moeda"
        Me.dgv_Caixa_Moeda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Caixa_Moeda.Size = New System.Drawing.Size(394, 363)
        Me.dgv_Caixa_Moeda.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnl_Valores)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 366)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1010, 79)
        Me.Panel1.TabIndex = 111
        '
        'pnl_Valores
        '
        Me.pnl_Valores.Controls.Add(Me.Label4)
        Me.pnl_Valores.Controls.Add(Me.lbl_Vl_Diferenca)
        Me.pnl_Valores.Controls.Add(Me.Label2)
        Me.pnl_Valores.Controls.Add(Me.lbl_Vl_Total_Digitado)
        Me.pnl_Valores.Controls.Add(Me.Label26)
        Me.pnl_Valores.Controls.Add(Me.lbl_Vl_Total)
        Me.pnl_Valores.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Valores.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Valores.Name = "pnl_Valores"
        Me.pnl_Valores.Size = New System.Drawing.Size(1010, 86)
        Me.pnl_Valores.TabIndex = 219
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(802, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 210
        Me.Label4.Text = "Valor Diferença"
        '
        'lbl_Vl_Diferenca
        '
        Me.lbl_Vl_Diferenca.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Vl_Diferenca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vl_Diferenca.Location = New System.Drawing.Point(903, 56)
        Me.lbl_Vl_Diferenca.Name = "lbl_Vl_Diferenca"
        Me.lbl_Vl_Diferenca.Size = New System.Drawing.Size(100, 18)
        Me.lbl_Vl_Diferenca.TabIndex = 209
        Me.lbl_Vl_Diferenca.Text = "0,00"
        Me.lbl_Vl_Diferenca.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(764, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 13)
        Me.Label2.TabIndex = 208
        Me.Label2.Text = "Valor Total Informado"
        '
        'lbl_Vl_Total_Digitado
        '
        Me.lbl_Vl_Total_Digitado.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Vl_Total_Digitado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vl_Total_Digitado.Location = New System.Drawing.Point(903, 29)
        Me.lbl_Vl_Total_Digitado.Name = "lbl_Vl_Total_Digitado"
        Me.lbl_Vl_Total_Digitado.Size = New System.Drawing.Size(100, 18)
        Me.lbl_Vl_Total_Digitado.TabIndex = 207
        Me.lbl_Vl_Total_Digitado.Text = "0,00"
        Me.lbl_Vl_Total_Digitado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(827, 5)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(68, 13)
        Me.Label26.TabIndex = 206
        Me.Label26.Text = "Valor Total"
        '
        'lbl_Vl_Total
        '
        Me.lbl_Vl_Total.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Vl_Total.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vl_Total.Location = New System.Drawing.Point(903, 2)
        Me.lbl_Vl_Total.Name = "lbl_Vl_Total"
        Me.lbl_Vl_Total.Size = New System.Drawing.Size(100, 18)
        Me.lbl_Vl_Total.TabIndex = 205
        Me.lbl_Vl_Total.Text = "0,00"
        Me.lbl_Vl_Total.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 67
        '
        'DS_FORMA_PAGAMENTO
        '
        Me.DS_FORMA_PAGAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FORMA_PAGAMENTO.DataPropertyName = "DS_FORMA_PAGAMENTO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_FORMA_PAGAMENTO.DefaultCellStyle = DataGridViewCellStyle3
        Me.DS_FORMA_PAGAMENTO.FillWeight = 125.0!
        Me.DS_FORMA_PAGAMENTO.HeaderText = "Notas / Moedas"
        Me.DS_FORMA_PAGAMENTO.Name = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO.ReadOnly = True
        Me.DS_FORMA_PAGAMENTO.Width = 125
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Format = "N0"
        DataGridViewCellStyle4.NullValue = "0"
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        Me.NR_QUANTIDADE.Width = 100
        '
        'VL_TOTAL_DIGITADO
        '
        Me.VL_TOTAL_DIGITADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_DIGITADO.DataPropertyName = "VL_TOTAL_DIGITADO"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = "0"
        Me.VL_TOTAL_DIGITADO.DefaultCellStyle = DataGridViewCellStyle5
        Me.VL_TOTAL_DIGITADO.FillWeight = 125.0!
        Me.VL_TOTAL_DIGITADO.HeaderText = "Sub Total"
        Me.VL_TOTAL_DIGITADO.Name = "VL_TOTAL_DIGITADO"
        Me.VL_TOTAL_DIGITADO.ReadOnly = True
        Me.VL_TOTAL_DIGITADO.Width = 125
        '
        'frm_Fechamento_Caixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 571)
        Me.Controls.Add(Me.tab_PreVendas)
        Me.Controls.Add(Me.gb_Filtro)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frm_Fechamento_Caixa"
        Me.Tag = "4"
        Me.Text = "Fechamento de Caixa"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.gb_Filtro.ResumeLayout(False)
        Me.gb_Filtro.PerformLayout()
        Me.tab_PreVendas.ResumeLayout(False)
        Me.tab_Notas_Fiscais.ResumeLayout(False)
        CType(Me.dgv_Caixa_Forma_Pagamento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Caixa_Moeda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnl_Valores.ResumeLayout(False)
        Me.pnl_Valores.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Limpar As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents gb_Filtro As System.Windows.Forms.GroupBox
    Friend WithEvents txt_DtFechamento As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tab_Notas_Fiscais As Windows.Forms.TabPage
    Friend WithEvents tab_PreVendas As Windows.Forms.TabControl
    Friend WithEvents btn_Gerar As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As Windows.Forms.ToolStripSeparator
    Friend WithEvents dgv_Caixa_Forma_Pagamento As Windows.Forms.DataGridView
    Friend WithEvents dgv_Caixa_Moeda As Windows.Forms.DataGridView
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents pnl_Valores As Windows.Forms.Panel
    Friend WithEvents Label26 As Windows.Forms.Label
    Friend WithEvents lbl_Vl_Total As Windows.Forms.Label
    Friend WithEvents txt_DtMovimento As Windows.Forms.TextBox
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents lbl_Vl_Diferenca As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents lbl_Vl_Total_Digitado As Windows.Forms.Label
    Friend WithEvents CD_TIPO_PAGAMENTO_DETALHAMENTO As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_FORMA_PAGAMENTO_DETALHAMENTO As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_DETALHAMENTO As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_DIGITADO_DETALHAMENTO As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_FORMA_PAGAMENTO As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_DIGITADO As Windows.Forms.DataGridViewTextBoxColumn
End Class
