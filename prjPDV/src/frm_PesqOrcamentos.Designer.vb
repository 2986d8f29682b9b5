<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqOrcamentos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PesqOrcamentos))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_MultiSelecao = New System.Windows.Forms.ToolStripButton()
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
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_Produtos = New System.Windows.Forms.TabPage()
        Me.dgv_Pesquisa_Itens = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_ATUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIQUIDO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Servicos = New System.Windows.Forms.TabPage()
        Me.dgv_Pesquisa_Servico = New System.Windows.Forms.DataGridView()
        Me.CD_ORCAMENTO_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UNIDADE_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.CD_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE_DIGITADA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_LIQUIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.sta_Info.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_Produtos.SuspendLayout()
        CType(Me.dgv_Pesquisa_Itens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Servicos.SuspendLayout()
        CType(Me.dgv_Pesquisa_Servico, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Panel1.Size = New System.Drawing.Size(993, 96)
        Me.Panel1.TabIndex = 14
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_MultiSelecao, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(993, 25)
        Me.Nav_Bar.TabIndex = 24
        Me.Nav_Bar.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(37, 22)
        Me.BindingNavigatorCountItem.Text = "de {0}"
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
        'btn_MultiSelecao
        '
        Me.btn_MultiSelecao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_MultiSelecao.Image = CType(resources.GetObject("btn_MultiSelecao.Image"), System.Drawing.Image)
        Me.btn_MultiSelecao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_MultiSelecao.Name = "btn_MultiSelecao"
        Me.btn_MultiSelecao.Size = New System.Drawing.Size(23, 22)
        Me.btn_MultiSelecao.Text = "ToolStripButton3"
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
        Me.BindingNavigatorPositionItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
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
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "EMPRESA", "ENTIDADE", "NOME ORÇAMENTO", "DATA EMISSÃO"})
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
        Me.Panel2.Location = New System.Drawing.Point(0, 505)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(993, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 483)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(993, 22)
        Me.sta_Info.TabIndex = 24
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
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_Produtos)
        Me.tab_Principal.Controls.Add(Me.tab_Servicos)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tab_Principal.Location = New System.Drawing.Point(0, 316)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(993, 167)
        Me.tab_Principal.TabIndex = 116
        '
        'tab_Produtos
        '
        Me.tab_Produtos.Controls.Add(Me.dgv_Pesquisa_Itens)
        Me.tab_Produtos.Location = New System.Drawing.Point(4, 22)
        Me.tab_Produtos.Name = "tab_Produtos"
        Me.tab_Produtos.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Produtos.Size = New System.Drawing.Size(985, 141)
        Me.tab_Produtos.TabIndex = 1
        Me.tab_Produtos.Text = "Produtos"
        Me.tab_Produtos.UseVisualStyleBackColor = True
        '
        'dgv_Pesquisa_Itens
        '
        Me.dgv_Pesquisa_Itens.AllowUserToAddRows = False
        Me.dgv_Pesquisa_Itens.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa_Itens.AllowUserToOrderColumns = True
        Me.dgv_Pesquisa_Itens.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pesquisa_Itens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa_Itens.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pesquisa_Itens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_MATERIAL_ITEM, Me.CD_IDENTIFICACAO, Me.DS_MATERIAL_ITEM, Me.NR_QUANTIDADE_ITEM, Me.NR_ESTOQUE_ATUAL, Me.VL_UNITARIO_ITEM, Me.VL_DESCONTO_ITEM, Me.VL_TOTAL_ITEM, Me.VL_LIQUIDO_ITEM})
        Me.dgv_Pesquisa_Itens.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa_Itens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa_Itens.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pesquisa_Itens.MultiSelect = False
        Me.dgv_Pesquisa_Itens.Name = "dgv_Pesquisa_Itens"
        Me.dgv_Pesquisa_Itens.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pesquisa_Itens.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa_Itens.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Pesquisa_Itens.RowTemplate.Height = 16
        Me.dgv_Pesquisa_Itens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa_Itens.Size = New System.Drawing.Size(979, 135)
        Me.dgv_Pesquisa_Itens.TabIndex = 100
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_MATERIAL_ITEM
        '
        Me.CD_MATERIAL_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL_ITEM.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL_ITEM.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_MATERIAL_ITEM.HeaderText = "Cód."
        Me.CD_MATERIAL_ITEM.Name = "CD_MATERIAL_ITEM"
        Me.CD_MATERIAL_ITEM.Width = 40
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.Width = 105
        '
        'DS_MATERIAL_ITEM
        '
        Me.DS_MATERIAL_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL_ITEM.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_MATERIAL_ITEM.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_MATERIAL_ITEM.FillWeight = 129.813!
        Me.DS_MATERIAL_ITEM.HeaderText = "Produto"
        Me.DS_MATERIAL_ITEM.Name = "DS_MATERIAL_ITEM"
        '
        'NR_QUANTIDADE_ITEM
        '
        Me.NR_QUANTIDADE_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ITEM.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.NR_QUANTIDADE_ITEM.DefaultCellStyle = DataGridViewCellStyle5
        Me.NR_QUANTIDADE_ITEM.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ITEM.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ITEM.Name = "NR_QUANTIDADE_ITEM"
        Me.NR_QUANTIDADE_ITEM.Width = 85
        '
        'NR_ESTOQUE_ATUAL
        '
        Me.NR_ESTOQUE_ATUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_ATUAL.DataPropertyName = "NR_ESTOQUE_ATUAL"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.NR_ESTOQUE_ATUAL.DefaultCellStyle = DataGridViewCellStyle6
        Me.NR_ESTOQUE_ATUAL.HeaderText = "Estoque Atual"
        Me.NR_ESTOQUE_ATUAL.Name = "NR_ESTOQUE_ATUAL"
        Me.NR_ESTOQUE_ATUAL.Width = 85
        '
        'VL_UNITARIO_ITEM
        '
        Me.VL_UNITARIO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ITEM.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ITEM.DefaultCellStyle = DataGridViewCellStyle7
        Me.VL_UNITARIO_ITEM.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ITEM.Name = "VL_UNITARIO_ITEM"
        Me.VL_UNITARIO_ITEM.Width = 85
        '
        'VL_DESCONTO_ITEM
        '
        Me.VL_DESCONTO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_ITEM.DataPropertyName = "VL_DESCONTO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.VL_DESCONTO_ITEM.DefaultCellStyle = DataGridViewCellStyle8
        Me.VL_DESCONTO_ITEM.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO_ITEM.Name = "VL_DESCONTO_ITEM"
        Me.VL_DESCONTO_ITEM.Width = 85
        '
        'VL_TOTAL_ITEM
        '
        Me.VL_TOTAL_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ITEM.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ITEM.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_TOTAL_ITEM.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ITEM.Name = "VL_TOTAL_ITEM"
        Me.VL_TOTAL_ITEM.Width = 85
        '
        'VL_LIQUIDO_ITEM
        '
        Me.VL_LIQUIDO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIQUIDO_ITEM.DataPropertyName = "VL_LIQUIDO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.VL_LIQUIDO_ITEM.DefaultCellStyle = DataGridViewCellStyle10
        Me.VL_LIQUIDO_ITEM.HeaderText = "Vl. Liquido"
        Me.VL_LIQUIDO_ITEM.Name = "VL_LIQUIDO_ITEM"
        Me.VL_LIQUIDO_ITEM.Width = 85
        '
        'tab_Servicos
        '
        Me.tab_Servicos.Controls.Add(Me.dgv_Pesquisa_Servico)
        Me.tab_Servicos.Location = New System.Drawing.Point(4, 22)
        Me.tab_Servicos.Name = "tab_Servicos"
        Me.tab_Servicos.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Servicos.Size = New System.Drawing.Size(985, 141)
        Me.tab_Servicos.TabIndex = 2
        Me.tab_Servicos.Text = "Serviços"
        Me.tab_Servicos.UseVisualStyleBackColor = True
        '
        'dgv_Pesquisa_Servico
        '
        Me.dgv_Pesquisa_Servico.AllowUserToAddRows = False
        Me.dgv_Pesquisa_Servico.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa_Servico.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa_Servico.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa_Servico.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa_Servico.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ORCAMENTO_SERVICO, Me.CD_SERVICO, Me.DS_SERVICO, Me.DS_UNIDADE_SERVICO, Me.NR_QUANTIDADE_SERVICO, Me.VL_UNITARIO_SERVICO, Me.VL_TOTAL_SERVICO})
        Me.dgv_Pesquisa_Servico.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa_Servico.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa_Servico.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pesquisa_Servico.Name = "dgv_Pesquisa_Servico"
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa_Servico.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dgv_Pesquisa_Servico.RowTemplate.Height = 16
        Me.dgv_Pesquisa_Servico.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa_Servico.Size = New System.Drawing.Size(979, 135)
        Me.dgv_Pesquisa_Servico.TabIndex = 29
        '
        'CD_ORCAMENTO_SERVICO
        '
        Me.CD_ORCAMENTO_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ORCAMENTO_SERVICO.DataPropertyName = "CD_ORCAMENTO"
        Me.CD_ORCAMENTO_SERVICO.HeaderText = "Lanc."
        Me.CD_ORCAMENTO_SERVICO.Name = "CD_ORCAMENTO_SERVICO"
        '
        'CD_SERVICO
        '
        Me.CD_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SERVICO.DataPropertyName = "CD_SERVICO"
        Me.CD_SERVICO.HeaderText = "Cód."
        Me.CD_SERVICO.Name = "CD_SERVICO"
        Me.CD_SERVICO.Width = 75
        '
        'DS_SERVICO
        '
        Me.DS_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_SERVICO.DataPropertyName = "DS_SERVICO"
        Me.DS_SERVICO.HeaderText = "Serviço"
        Me.DS_SERVICO.Name = "DS_SERVICO"
        '
        'DS_UNIDADE_SERVICO
        '
        Me.DS_UNIDADE_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UNIDADE_SERVICO.DataPropertyName = "DS_UNIDADE"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_UNIDADE_SERVICO.DefaultCellStyle = DataGridViewCellStyle12
        Me.DS_UNIDADE_SERVICO.HeaderText = "UN"
        Me.DS_UNIDADE_SERVICO.Name = "DS_UNIDADE_SERVICO"
        Me.DS_UNIDADE_SERVICO.Width = 45
        '
        'NR_QUANTIDADE_SERVICO
        '
        Me.NR_QUANTIDADE_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_SERVICO.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_QUANTIDADE_SERVICO.DefaultCellStyle = DataGridViewCellStyle13
        Me.NR_QUANTIDADE_SERVICO.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_SERVICO.Name = "NR_QUANTIDADE_SERVICO"
        '
        'VL_UNITARIO_SERVICO
        '
        Me.VL_UNITARIO_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_SERVICO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_SERVICO.DefaultCellStyle = DataGridViewCellStyle14
        Me.VL_UNITARIO_SERVICO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_SERVICO.Name = "VL_UNITARIO_SERVICO"
        '
        'VL_TOTAL_SERVICO
        '
        Me.VL_TOTAL_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_SERVICO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "N2"
        DataGridViewCellStyle15.NullValue = Nothing
        Me.VL_TOTAL_SERVICO.DefaultCellStyle = DataGridViewCellStyle15
        Me.VL_TOTAL_SERVICO.HeaderText = "Valor Total"
        Me.VL_TOTAL_SERVICO.Name = "VL_TOTAL_SERVICO"
        Me.VL_TOTAL_SERVICO.Width = 200
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_Pesquisa.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ORCAMENTO, Me.CD_FILIAL, Me.CD_STATUS, Me.DT_EMISSAO, Me.DS_ENTIDADE, Me.DS_ENTIDADE_DIGITADA, Me.VL_TOTAL, Me.VL_TOTAL_LIQUIDO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle17
        Me.dgv_Pesquisa.RowTemplate.Height = 16
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(993, 220)
        Me.dgv_Pesquisa.TabIndex = 117
        '
        'CD_ORCAMENTO
        '
        Me.CD_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ORCAMENTO.DataPropertyName = "CD_ORCAMENTO"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle18
        Me.CD_ORCAMENTO.FillWeight = 10.15228!
        Me.CD_ORCAMENTO.HeaderText = "Cód."
        Me.CD_ORCAMENTO.Name = "CD_ORCAMENTO"
        Me.CD_ORCAMENTO.Width = 75
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL.DefaultCellStyle = DataGridViewCellStyle19
        Me.CD_FILIAL.HeaderText = "Filial"
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.Width = 75
        '
        'CD_STATUS
        '
        Me.CD_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS.DataPropertyName = "CD_STATUS"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS.DefaultCellStyle = DataGridViewCellStyle20
        Me.CD_STATUS.HeaderText = "ST"
        Me.CD_STATUS.Name = "CD_STATUS"
        Me.CD_STATUS.Width = 30
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.Format = "d"
        DataGridViewCellStyle21.NullValue = Nothing
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle21
        Me.DT_EMISSAO.HeaderText = "Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        Me.DS_ENTIDADE.HeaderText = "Entidade"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        '
        'DS_ENTIDADE_DIGITADA
        '
        Me.DS_ENTIDADE_DIGITADA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE_DIGITADA.DataPropertyName = "DS_ENTIDADE_DIGITADA"
        Me.DS_ENTIDADE_DIGITADA.HeaderText = "Nome Orçamento"
        Me.DS_ENTIDADE_DIGITADA.Name = "DS_ENTIDADE_DIGITADA"
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "C2"
        DataGridViewCellStyle22.NullValue = "0"
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle22
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        '
        'VL_TOTAL_LIQUIDO
        '
        Me.VL_TOTAL_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_LIQUIDO.DataPropertyName = "VL_TOTAL_LIQUIDO"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "N2"
        DataGridViewCellStyle23.NullValue = "0"
        Me.VL_TOTAL_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle23
        Me.VL_TOTAL_LIQUIDO.HeaderText = "Vl. Líquido"
        Me.VL_TOTAL_LIQUIDO.Name = "VL_TOTAL_LIQUIDO"
        '
        'frm_PesqOrcamentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(993, 505)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.tab_Principal)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frm_PesqOrcamentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa DAV-s Itens Orçamento"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.sta_Info.ResumeLayout(False)
        Me.sta_Info.PerformLayout()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_Produtos.ResumeLayout(False)
        CType(Me.dgv_Pesquisa_Itens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Servicos.ResumeLayout(False)
        CType(Me.dgv_Pesquisa_Servico, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents btn_MultiSelecao As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents tab_Principal As System.Windows.Forms.TabControl
    Friend WithEvents tab_Produtos As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Pesquisa_Itens As System.Windows.Forms.DataGridView
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_MATERIAL_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_IDENTIFICACAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_ESTOQUE_ATUAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_LIQUIDO_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tab_Servicos As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Pesquisa_Servico As System.Windows.Forms.DataGridView
    Friend WithEvents CD_ORCAMENTO_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_UNIDADE_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_SERVICO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents CD_ORCAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_FILIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_LIQUIDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE_DIGITADA As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
