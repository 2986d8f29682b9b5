<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqPreVenda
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PesqPreVenda))
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_CancelaPreVenda = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.txt_Texto = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_Metodo = New System.Windows.Forms.ComboBox()
        Me.cmb_Campos = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.sta_Info = New System.Windows.Forms.StatusStrip()
        Me.st_Pesquisa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_VENDEDOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_PRE_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.dgv_Pesquisa_Itens = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_PRODUTO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PRODUTO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_ATUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIQUIDO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_Produtos = New System.Windows.Forms.TabPage()
        Me.Panel1.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.sta_Info.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Pesquisa_Itens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Principal.SuspendLayout()
        Me.tab_Produtos.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Nav_Bar)
        Me.Panel1.Controls.Add(Me.txt_Texto)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmb_Metodo)
        Me.Panel1.Controls.Add(Me.cmb_Campos)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(730, 96)
        Me.Panel1.TabIndex = 14
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_CancelaPreVenda, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(730, 25)
        Me.Nav_Bar.TabIndex = 19
        Me.Nav_Bar.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(35, 22)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total de Registros Encontrados"
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.Text = "ToolStripButton1"
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.Text = "ToolStripButton2"
        '
        'btn_CancelaPreVenda
        '
        Me.btn_CancelaPreVenda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_CancelaPreVenda.Image = CType(resources.GetObject("btn_CancelaPreVenda.Image"), System.Drawing.Image)
        Me.btn_CancelaPreVenda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_CancelaPreVenda.Name = "btn_CancelaPreVenda"
        Me.btn_CancelaPreVenda.Size = New System.Drawing.Size(23, 22)
        Me.btn_CancelaPreVenda.ToolTipText = "Cancelar Pré-Vendas"
        Me.btn_CancelaPreVenda.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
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
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 23)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BindingNavigatorPositionItem.ToolTipText = "Posição Atual"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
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
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        Me.btn_Sair.Text = "ToolStripButton4"
        '
        'txt_Texto
        '
        Me.txt_Texto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Texto.Location = New System.Drawing.Point(249, 68)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(478, 21)
        Me.txt_Texto.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(246, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Texto"
        '
        'cmb_Metodo
        '
        Me.cmb_Metodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Metodo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Metodo.FormattingEnabled = True
        Me.cmb_Metodo.Items.AddRange(New Object() {"INICIANDO EM", "CONTENDO"})
        Me.cmb_Metodo.Location = New System.Drawing.Point(61, 68)
        Me.cmb_Metodo.Name = "cmb_Metodo"
        Me.cmb_Metodo.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Metodo.TabIndex = 3
        '
        'cmb_Campos
        '
        Me.cmb_Campos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Campos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Campos.FormattingEnabled = True
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO PRÉ VENDA", "VENDEDOR", "CLIENTE", "DATA EMISSÃO"})
        Me.cmb_Campos.Location = New System.Drawing.Point(61, 44)
        Me.cmb_Campos.Name = "cmb_Campos"
        Me.cmb_Campos.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Campos.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Método"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Campo"
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 403)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(730, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 381)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(730, 22)
        Me.sta_Info.TabIndex = 18
        Me.sta_Info.Text = "StatusStrip1"
        '
        'st_Pesquisa
        '
        Me.st_Pesquisa.AutoSize = False
        Me.st_Pesquisa.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Pesquisa.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.st_Pesquisa.Name = "st_Pesquisa"
        Me.st_Pesquisa.Size = New System.Drawing.Size(400, 17)
        Me.st_Pesquisa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        Me.VL_TOTAL.HeaderText = "Valor Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        Me.VL_TOTAL.Width = 125
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        Me.DT_EMISSAO.HeaderText = "Dt. Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        '
        'DS_VENDEDOR
        '
        Me.DS_VENDEDOR.DataPropertyName = "DS_VENDEDOR"
        Me.DS_VENDEDOR.FillWeight = 189.8477!
        Me.DS_VENDEDOR.HeaderText = "Vendedor"
        Me.DS_VENDEDOR.Name = "DS_VENDEDOR"
        '
        'DS_CLIENTE
        '
        Me.DS_CLIENTE.DataPropertyName = "DS_CLIENTE"
        Me.DS_CLIENTE.HeaderText = "Cliente"
        Me.DS_CLIENTE.Name = "DS_CLIENTE"
        '
        'CD_STATUS
        '
        Me.CD_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS.DataPropertyName = "CD_STATUS"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS.DefaultCellStyle = DataGridViewCellStyle10
        Me.CD_STATUS.HeaderText = "ST"
        Me.CD_STATUS.Name = "CD_STATUS"
        Me.CD_STATUS.Width = 30
        '
        'CD_PRE_VENDA
        '
        Me.CD_PRE_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRE_VENDA.DataPropertyName = "CD_PRE_VENDA"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRE_VENDA.DefaultCellStyle = DataGridViewCellStyle13
        Me.CD_PRE_VENDA.FillWeight = 10.15228!
        Me.CD_PRE_VENDA.HeaderText = "Cód."
        Me.CD_PRE_VENDA.Name = "CD_PRE_VENDA"
        Me.CD_PRE_VENDA.Width = 75
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_Pesquisa.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PRE_VENDA, Me.CD_STATUS, Me.DS_CLIENTE, Me.DS_VENDEDOR, Me.DT_EMISSAO, Me.VL_TOTAL})
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.dgv_Pesquisa.RowTemplate.Height = 16
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(730, 139)
        Me.dgv_Pesquisa.TabIndex = 19
        '
        'dgv_Pesquisa_Itens
        '
        Me.dgv_Pesquisa_Itens.AllowUserToAddRows = False
        Me.dgv_Pesquisa_Itens.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa_Itens.AllowUserToOrderColumns = True
        Me.dgv_Pesquisa_Itens.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_Pesquisa_Itens.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pesquisa_Itens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa_Itens.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pesquisa_Itens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_PRODUTO_ITEM, Me.CD_IDENTIFICACAO, Me.DS_PRODUTO_ITEM, Me.NR_QUANTIDADE_ITEM, Me.NR_ESTOQUE_ATUAL, Me.VL_UNITARIO_ITEM, Me.VL_DESCONTO_ITEM, Me.VL_TOTAL_ITEM, Me.VL_LIQUIDO_ITEM})
        Me.dgv_Pesquisa_Itens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa_Itens.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pesquisa_Itens.MultiSelect = False
        Me.dgv_Pesquisa_Itens.Name = "dgv_Pesquisa_Itens"
        Me.dgv_Pesquisa_Itens.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pesquisa_Itens.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa_Itens.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgv_Pesquisa_Itens.RowTemplate.Height = 16
        Me.dgv_Pesquisa_Itens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa_Itens.Size = New System.Drawing.Size(718, 116)
        Me.dgv_Pesquisa_Itens.TabIndex = 100
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle6
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_PRODUTO_ITEM
        '
        Me.CD_PRODUTO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRODUTO_ITEM.DataPropertyName = "CD_PRODUTO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRODUTO_ITEM.DefaultCellStyle = DataGridViewCellStyle11
        Me.CD_PRODUTO_ITEM.HeaderText = "Cód."
        Me.CD_PRODUTO_ITEM.Name = "CD_PRODUTO_ITEM"
        Me.CD_PRODUTO_ITEM.Width = 40
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.Width = 105
        '
        'DS_PRODUTO_ITEM
        '
        Me.DS_PRODUTO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PRODUTO_ITEM.DataPropertyName = "DS_PRODUTO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.Format = "d"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.DS_PRODUTO_ITEM.DefaultCellStyle = DataGridViewCellStyle8
        Me.DS_PRODUTO_ITEM.FillWeight = 129.813!
        Me.DS_PRODUTO_ITEM.HeaderText = "Produto"
        Me.DS_PRODUTO_ITEM.Name = "DS_PRODUTO_ITEM"
        '
        'NR_QUANTIDADE_ITEM
        '
        Me.NR_QUANTIDADE_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ITEM.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.NR_QUANTIDADE_ITEM.DefaultCellStyle = DataGridViewCellStyle2
        Me.NR_QUANTIDADE_ITEM.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ITEM.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ITEM.Name = "NR_QUANTIDADE_ITEM"
        '
        'NR_ESTOQUE_ATUAL
        '
        Me.NR_ESTOQUE_ATUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_ATUAL.DataPropertyName = "NR_ESTOQUE_ATUAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N2"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.NR_ESTOQUE_ATUAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.NR_ESTOQUE_ATUAL.HeaderText = "Estoque Atual"
        Me.NR_ESTOQUE_ATUAL.Name = "NR_ESTOQUE_ATUAL"
        '
        'VL_UNITARIO_ITEM
        '
        Me.VL_UNITARIO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ITEM.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ITEM.DefaultCellStyle = DataGridViewCellStyle1
        Me.VL_UNITARIO_ITEM.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ITEM.Name = "VL_UNITARIO_ITEM"
        '
        'VL_DESCONTO_ITEM
        '
        Me.VL_DESCONTO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_ITEM.DataPropertyName = "VL_DESCONTO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.VL_DESCONTO_ITEM.DefaultCellStyle = DataGridViewCellStyle7
        Me.VL_DESCONTO_ITEM.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO_ITEM.Name = "VL_DESCONTO_ITEM"
        Me.VL_DESCONTO_ITEM.Width = 85
        '
        'VL_TOTAL_ITEM
        '
        Me.VL_TOTAL_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ITEM.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ITEM.DefaultCellStyle = DataGridViewCellStyle4
        Me.VL_TOTAL_ITEM.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ITEM.Name = "VL_TOTAL_ITEM"
        '
        'VL_LIQUIDO_ITEM
        '
        Me.VL_LIQUIDO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIQUIDO_ITEM.DataPropertyName = "VL_LIQUIDO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.VL_LIQUIDO_ITEM.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_LIQUIDO_ITEM.HeaderText = "Vl. Liquido"
        Me.VL_LIQUIDO_ITEM.Name = "VL_LIQUIDO_ITEM"
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_Produtos)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tab_Principal.Location = New System.Drawing.Point(0, 235)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(730, 146)
        Me.tab_Principal.TabIndex = 117
        '
        'tab_Produtos
        '
        Me.tab_Produtos.Controls.Add(Me.dgv_Pesquisa_Itens)
        Me.tab_Produtos.Location = New System.Drawing.Point(4, 22)
        Me.tab_Produtos.Name = "tab_Produtos"
        Me.tab_Produtos.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.tab_Produtos.Size = New System.Drawing.Size(722, 120)
        Me.tab_Produtos.TabIndex = 1
        Me.tab_Produtos.Text = "Produtos"
        Me.tab_Produtos.UseVisualStyleBackColor = True
        '
        'frm_PesqPreVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(730, 403)
        Me.Controls.Add(Me.tab_Principal)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frm_PesqPreVenda"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa Pré-Venda"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.sta_Info.ResumeLayout(False)
        Me.sta_Info.PerformLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Pesquisa_Itens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_Produtos.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_Texto As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_Metodo As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Campos As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_CancelaPreVenda As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents sta_Info As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Pesquisa As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_VENDEDOR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_CLIENTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_PRE_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents dgv_Pesquisa_Itens As System.Windows.Forms.DataGridView
    Friend WithEvents tab_Principal As TabControl
    Friend WithEvents tab_Produtos As TabPage
    Friend WithEvents CD_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents CD_PRODUTO_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents CD_IDENTIFICACAO As DataGridViewTextBoxColumn
    Friend WithEvents DS_PRODUTO_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents NR_ESTOQUE_ATUAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents VL_LIQUIDO_ITEM As DataGridViewTextBoxColumn
End Class
