<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Mesclar_PreVenda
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Mesclar_PreVenda))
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
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Limpar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Ratear = New System.Windows.Forms.ToolStripButton()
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
        Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
        Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.gb_Filtro = New System.Windows.Forms.GroupBox()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.tab_PreVendas = New System.Windows.Forms.TabControl()
        Me.tab_Notas_Fiscais = New System.Windows.Forms.TabPage()
        Me.dgv_PreVenda_Itens = New System.Windows.Forms.DataGridView()
        Me.CD_PRE_VENDA_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ITEM_NOVO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PRODUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_PreVenda = New System.Windows.Forms.DataGridView()
        Me.CD_PRE_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_VENDEDOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_VENDEDOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_GERAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gb_Titulos = New System.Windows.Forms.GroupBox()
        Me.dgv_Nova_PreVenda = New System.Windows.Forms.DataGridView()
        Me.CD_PRE_VENDA_ORIGEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_PRODUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PRODUTO_NOVA_PRE_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ITEM_NOVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PR_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PR_ACRESCIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ACRESCIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CANCELADO = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.X_ITEM_CANCELADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.gb_Filtro.SuspendLayout()
        Me.tab_PreVendas.SuspendLayout()
        Me.tab_Notas_Fiscais.SuspendLayout()
        CType(Me.dgv_PreVenda_Itens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_PreVenda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_Titulos.SuspendLayout()
        CType(Me.dgv_Nova_PreVenda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(38, 22)
        Me.BindingNavigatorCountItem.Text = "de {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number de items"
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
        'nav_Bar
        '
        Me.nav_Bar.AddNewItem = Nothing
        Me.nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar.CountItem = Me.ToolStripLabel1
        Me.nav_Bar.DeleteItem = Nothing
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Limpar, Me.btn_Ratear, Me.separador1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator3, Me.btn_Sair, Me.ToolStripSeparator4, Me.btn_Todos, Me.btn_Nenhum, Me.ToolStripSeparator5})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(925, 25)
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
        'btn_Ratear
        '
        Me.btn_Ratear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ratear.Image = CType(resources.GetObject("btn_Ratear.Image"), System.Drawing.Image)
        Me.btn_Ratear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ratear.Name = "btn_Ratear"
        Me.btn_Ratear.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ratear.ToolTipText = "Mesclar Pre-Vendas e Gerar uma nova Pré-Venda"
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
        'btn_Todos
        '
        Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
        Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Todos.Name = "btn_Todos"
        Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Todos.ToolTipText = "Selecionar Todos os Titulos"
        '
        'btn_Nenhum
        '
        Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
        Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nenhum.Name = "btn_Nenhum"
        Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nenhum.ToolTipText = "Desmarcar Todos os Títulos"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'gb_Filtro
        '
        Me.gb_Filtro.Controls.Add(Me.lbl_Vendedor)
        Me.gb_Filtro.Controls.Add(Me.btn_Vendedor)
        Me.gb_Filtro.Controls.Add(Me.Label4)
        Me.gb_Filtro.Controls.Add(Me.txt_Vendedor)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Final)
        Me.gb_Filtro.Controls.Add(Me.Label3)
        Me.gb_Filtro.Controls.Add(Me.Label5)
        Me.gb_Filtro.Controls.Add(Me.lbl_Entidade)
        Me.gb_Filtro.Controls.Add(Me.btn_Entidade)
        Me.gb_Filtro.Controls.Add(Me.Label8)
        Me.gb_Filtro.Controls.Add(Me.txt_Entidade)
        Me.gb_Filtro.Controls.Add(Me.txt_DtInicial)
        Me.gb_Filtro.Controls.Add(Me.txt_DtFinal)
        Me.gb_Filtro.Controls.Add(Me.Label15)
        Me.gb_Filtro.Controls.Add(Me.Label14)
        Me.gb_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_Filtro.Location = New System.Drawing.Point(0, 25)
        Me.gb_Filtro.Name = "gb_Filtro"
        Me.gb_Filtro.Size = New System.Drawing.Size(925, 126)
        Me.gb_Filtro.TabIndex = 1
        Me.gb_Filtro.TabStop = False
        Me.gb_Filtro.Text = " Filtros "
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(239, 96)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Vendedor.TabIndex = 101
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(199, 91)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(35, 23)
        Me.btn_Vendedor.TabIndex = 7
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(65, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 100
        Me.Label4.Text = "Vendedor"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(138, 92)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 6
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(137, 44)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Inicial.TabIndex = 2
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(294, 44)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Final.TabIndex = 3
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(255, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "à"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 13)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Número Pré-Venda"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(238, 72)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 89
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(199, 67)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(35, 23)
        Me.btn_Entidade.TabIndex = 5
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(77, 71)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 13)
        Me.Label8.TabIndex = 88
        Me.Label8.Text = "Cliente"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(138, 68)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 4
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(137, 20)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(294, 20)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(255, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "à"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(101, 13)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Data de Emissão de"
        '
        'tab_PreVendas
        '
        Me.tab_PreVendas.Controls.Add(Me.tab_Notas_Fiscais)
        Me.tab_PreVendas.Dock = System.Windows.Forms.DockStyle.Top
        Me.tab_PreVendas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_PreVendas.Location = New System.Drawing.Point(0, 151)
        Me.tab_PreVendas.Name = "tab_PreVendas"
        Me.tab_PreVendas.SelectedIndex = 0
        Me.tab_PreVendas.Size = New System.Drawing.Size(925, 315)
        Me.tab_PreVendas.TabIndex = 0
        '
        'tab_Notas_Fiscais
        '
        Me.tab_Notas_Fiscais.Controls.Add(Me.dgv_PreVenda_Itens)
        Me.tab_Notas_Fiscais.Controls.Add(Me.dgv_PreVenda)
        Me.tab_Notas_Fiscais.Location = New System.Drawing.Point(4, 22)
        Me.tab_Notas_Fiscais.Name = "tab_Notas_Fiscais"
        Me.tab_Notas_Fiscais.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Notas_Fiscais.Size = New System.Drawing.Size(917, 289)
        Me.tab_Notas_Fiscais.TabIndex = 0
        Me.tab_Notas_Fiscais.Text = "Pré-Vendas Pesquisadas"
        Me.tab_Notas_Fiscais.UseVisualStyleBackColor = True
        '
        'dgv_PreVenda_Itens
        '
        Me.dgv_PreVenda_Itens.AllowUserToAddRows = False
        Me.dgv_PreVenda_Itens.AllowUserToDeleteRows = False
        Me.dgv_PreVenda_Itens.AllowUserToOrderColumns = True
        Me.dgv_PreVenda_Itens.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_PreVenda_Itens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_PreVenda_Itens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PRE_VENDA_ITEM, Me.CD_ITEM_NOVO, Me.DataGridViewTextBoxColumn3, Me.DS_PRODUTO, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11})
        Me.dgv_PreVenda_Itens.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_PreVenda_Itens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_PreVenda_Itens.Location = New System.Drawing.Point(3, 182)
        Me.dgv_PreVenda_Itens.MultiSelect = False
        Me.dgv_PreVenda_Itens.Name = "dgv_PreVenda_Itens"
        Me.dgv_PreVenda_Itens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_PreVenda_Itens.Size = New System.Drawing.Size(911, 104)
        Me.dgv_PreVenda_Itens.TabIndex = 109
        '
        'CD_PRE_VENDA_ITEM
        '
        Me.CD_PRE_VENDA_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRE_VENDA_ITEM.DataPropertyName = "CD_PRE_VENDA_ITEM"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRE_VENDA_ITEM.DefaultCellStyle = DataGridViewCellStyle1
        Me.CD_PRE_VENDA_ITEM.HeaderText = "Cód."
        Me.CD_PRE_VENDA_ITEM.Name = "CD_PRE_VENDA_ITEM"
        Me.CD_PRE_VENDA_ITEM.Width = 40
        '
        'CD_ITEM_NOVO
        '
        Me.CD_ITEM_NOVO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM_NOVO.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM_NOVO.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_ITEM_NOVO.HeaderText = "Item"
        Me.CD_ITEM_NOVO.Name = "CD_ITEM_NOVO"
        Me.CD_ITEM_NOVO.Width = 40
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "CD_PRODUTO"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Cód."
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 56
        '
        'DS_PRODUTO
        '
        Me.DS_PRODUTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PRODUTO.DataPropertyName = "DS_PRODUTO"
        Me.DS_PRODUTO.HeaderText = "Produto"
        Me.DS_PRODUTO.Name = "DS_PRODUTO"
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn5.HeaderText = "Quantidade"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 97
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn6.HeaderText = "Unitário"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 77
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "VL_TOTAL_ITEM"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn7.HeaderText = "Total Item"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 92
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "PR_DESCONTO"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn8.HeaderText = "% Desconto"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 101
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "VL_DESCONTO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn9.HeaderText = "Valor Desconto"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Width = 117
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "PR_ACRESCIMO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn10.HeaderText = "% Acréscimo"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 107
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.DataPropertyName = "VL_ACRESCIMO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn11.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn11.HeaderText = "Valor Acréscimo"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Width = 123
        '
        'dgv_PreVenda
        '
        Me.dgv_PreVenda.AllowUserToAddRows = False
        Me.dgv_PreVenda.AllowUserToDeleteRows = False
        Me.dgv_PreVenda.AllowUserToOrderColumns = True
        Me.dgv_PreVenda.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_PreVenda.BackgroundColor = System.Drawing.Color.White
        Me.dgv_PreVenda.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PRE_VENDA, Me.CD_STATUS, Me.CD_CLIENTE, Me.DS_CLIENTE, Me.CD_VENDEDOR, Me.DS_VENDEDOR, Me.DT_EMISSAO, Me.VL_TOTAL_GERAL})
        Me.dgv_PreVenda.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgv_PreVenda.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_PreVenda.Location = New System.Drawing.Point(3, 3)
        Me.dgv_PreVenda.MultiSelect = False
        Me.dgv_PreVenda.Name = "dgv_PreVenda"
        Me.dgv_PreVenda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_PreVenda.Size = New System.Drawing.Size(911, 179)
        Me.dgv_PreVenda.TabIndex = 107
        '
        'CD_PRE_VENDA
        '
        Me.CD_PRE_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRE_VENDA.DataPropertyName = "CD_PRE_VENDA"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRE_VENDA.DefaultCellStyle = DataGridViewCellStyle10
        Me.CD_PRE_VENDA.HeaderText = "Nr. Pré-Venda"
        Me.CD_PRE_VENDA.Name = "CD_PRE_VENDA"
        '
        'CD_STATUS
        '
        Me.CD_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS.DataPropertyName = "CD_STATUS"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS.DefaultCellStyle = DataGridViewCellStyle11
        Me.CD_STATUS.HeaderText = "ST"
        Me.CD_STATUS.Name = "CD_STATUS"
        Me.CD_STATUS.Width = 30
        '
        'CD_CLIENTE
        '
        Me.CD_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CLIENTE.DataPropertyName = "CD_CLIENTE"
        Me.CD_CLIENTE.HeaderText = "Cód."
        Me.CD_CLIENTE.Name = "CD_CLIENTE"
        Me.CD_CLIENTE.Width = 50
        '
        'DS_CLIENTE
        '
        Me.DS_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CLIENTE.DataPropertyName = "DS_CLIENTE"
        Me.DS_CLIENTE.HeaderText = "Cliente"
        Me.DS_CLIENTE.Name = "DS_CLIENTE"
        '
        'CD_VENDEDOR
        '
        Me.CD_VENDEDOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_VENDEDOR.DataPropertyName = "CD_VENDEDOR"
        Me.CD_VENDEDOR.HeaderText = "Cód."
        Me.CD_VENDEDOR.Name = "CD_VENDEDOR"
        Me.CD_VENDEDOR.Width = 50
        '
        'DS_VENDEDOR
        '
        Me.DS_VENDEDOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_VENDEDOR.DataPropertyName = "DS_VENDEDOR"
        Me.DS_VENDEDOR.HeaderText = "Vendedor"
        Me.DS_VENDEDOR.Name = "DS_VENDEDOR"
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle12
        Me.DT_EMISSAO.HeaderText = "Data Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        '
        'VL_TOTAL_GERAL
        '
        Me.VL_TOTAL_GERAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_GERAL.DataPropertyName = "VL_TOTAL_GERAL"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_GERAL.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_TOTAL_GERAL.HeaderText = "Valor Total"
        Me.VL_TOTAL_GERAL.Name = "VL_TOTAL_GERAL"
        Me.VL_TOTAL_GERAL.Width = 150
        '
        'gb_Titulos
        '
        Me.gb_Titulos.Controls.Add(Me.dgv_Nova_PreVenda)
        Me.gb_Titulos.Controls.Add(Me.Panel1)
        Me.gb_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gb_Titulos.Location = New System.Drawing.Point(0, 466)
        Me.gb_Titulos.Name = "gb_Titulos"
        Me.gb_Titulos.Size = New System.Drawing.Size(925, 232)
        Me.gb_Titulos.TabIndex = 107
        Me.gb_Titulos.TabStop = False
        Me.gb_Titulos.Text = "Itens Selecionados para Gerar novas Pré-Vendas"
        '
        'dgv_Nova_PreVenda
        '
        Me.dgv_Nova_PreVenda.AllowUserToAddRows = False
        Me.dgv_Nova_PreVenda.AllowUserToDeleteRows = False
        Me.dgv_Nova_PreVenda.AllowUserToOrderColumns = True
        Me.dgv_Nova_PreVenda.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Nova_PreVenda.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Nova_PreVenda.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PRE_VENDA_ORIGEM, Me.CD_ITEM, Me.CD_PRODUTO, Me.DS_PRODUTO_NOVA_PRE_VENDA, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_TOTAL_ITEM_NOVA, Me.PR_DESCONTO, Me.VL_DESCONTO, Me.PR_ACRESCIMO, Me.VL_ACRESCIMO, Me.X_CANCELADO, Me.X_ITEM_CANCELADO, Me.CD_ID})
        Me.dgv_Nova_PreVenda.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Nova_PreVenda.Location = New System.Drawing.Point(3, 47)
        Me.dgv_Nova_PreVenda.MultiSelect = False
        Me.dgv_Nova_PreVenda.Name = "dgv_Nova_PreVenda"
        Me.dgv_Nova_PreVenda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Nova_PreVenda.Size = New System.Drawing.Size(919, 182)
        Me.dgv_Nova_PreVenda.TabIndex = 108
        '
        'CD_PRE_VENDA_ORIGEM
        '
        Me.CD_PRE_VENDA_ORIGEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRE_VENDA_ORIGEM.DataPropertyName = "CD_PRE_VENDA_ORIGEM"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRE_VENDA_ORIGEM.DefaultCellStyle = DataGridViewCellStyle14
        Me.CD_PRE_VENDA_ORIGEM.HeaderText = "Cód."
        Me.CD_PRE_VENDA_ORIGEM.Name = "CD_PRE_VENDA_ORIGEM"
        Me.CD_PRE_VENDA_ORIGEM.Width = 40
        '
        'CD_ITEM
        '
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 54
        '
        'CD_PRODUTO
        '
        Me.CD_PRODUTO.DataPropertyName = "CD_PRODUTO"
        Me.CD_PRODUTO.HeaderText = "Cód."
        Me.CD_PRODUTO.Name = "CD_PRODUTO"
        Me.CD_PRODUTO.Width = 55
        '
        'DS_PRODUTO_NOVA_PRE_VENDA
        '
        Me.DS_PRODUTO_NOVA_PRE_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PRODUTO_NOVA_PRE_VENDA.DataPropertyName = "DS_PRODUTO_NOVA_PRE_VENDA"
        Me.DS_PRODUTO_NOVA_PRE_VENDA.HeaderText = "Produto"
        Me.DS_PRODUTO_NOVA_PRE_VENDA.MinimumWidth = 100
        Me.DS_PRODUTO_NOVA_PRE_VENDA.Name = "DS_PRODUTO_NOVA_PRE_VENDA"
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        Me.NR_QUANTIDADE.Width = 88
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        Me.VL_UNITARIO.HeaderText = "Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        Me.VL_UNITARIO.Width = 69
        '
        'VL_TOTAL_ITEM_NOVA
        '
        Me.VL_TOTAL_ITEM_NOVA.DataPropertyName = "VL_TOTAL_ITEM_NOVA"
        Me.VL_TOTAL_ITEM_NOVA.HeaderText = "Total Item"
        Me.VL_TOTAL_ITEM_NOVA.Name = "VL_TOTAL_ITEM_NOVA"
        Me.VL_TOTAL_ITEM_NOVA.Width = 81
        '
        'PR_DESCONTO
        '
        Me.PR_DESCONTO.DataPropertyName = "PR_DESCONTO"
        Me.PR_DESCONTO.HeaderText = "% Desconto"
        Me.PR_DESCONTO.Name = "PR_DESCONTO"
        Me.PR_DESCONTO.Width = 91
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        Me.VL_DESCONTO.HeaderText = "Valor Desconto"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.Width = 104
        '
        'PR_ACRESCIMO
        '
        Me.PR_ACRESCIMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_ACRESCIMO.DataPropertyName = "PR_ACRESCIMO"
        Me.PR_ACRESCIMO.HeaderText = "% Acréscimo"
        Me.PR_ACRESCIMO.Name = "PR_ACRESCIMO"
        Me.PR_ACRESCIMO.Width = 91
        '
        'VL_ACRESCIMO
        '
        Me.VL_ACRESCIMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ACRESCIMO.DataPropertyName = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.HeaderText = "Valor Acréscimo"
        Me.VL_ACRESCIMO.Name = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.Width = 104
        '
        'X_CANCELADO
        '
        Me.X_CANCELADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_CANCELADO.DataPropertyName = "X_CANCELADO"
        Me.X_CANCELADO.HeaderText = "Cancelar"
        Me.X_CANCELADO.Name = "X_CANCELADO"
        Me.X_CANCELADO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.X_CANCELADO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.X_CANCELADO.Text = "Cancelar"
        Me.X_CANCELADO.Width = 60
        '
        'X_ITEM_CANCELADO
        '
        Me.X_ITEM_CANCELADO.DataPropertyName = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.HeaderText = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.Name = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.Visible = False
        Me.X_ITEM_CANCELADO.Width = 135
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 63
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(919, 30)
        Me.Panel1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(279, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "RELAÇÃO DE ITENS MESCLADOS PARA GERAR NOVA PRÉ-VENDA"
        '
        'frm_Mesclar_PreVenda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(925, 698)
        Me.Controls.Add(Me.gb_Titulos)
        Me.Controls.Add(Me.tab_PreVendas)
        Me.Controls.Add(Me.gb_Filtro)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frm_Mesclar_PreVenda"
        Me.Tag = "4"
        Me.Text = "Mesclar Pré-Vendas"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.gb_Filtro.ResumeLayout(False)
        Me.gb_Filtro.PerformLayout()
        Me.tab_PreVendas.ResumeLayout(False)
        Me.tab_Notas_Fiscais.ResumeLayout(False)
        CType(Me.dgv_PreVenda_Itens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_PreVenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_Titulos.ResumeLayout(False)
        CType(Me.dgv_Nova_PreVenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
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
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tab_Notas_Fiscais As System.Windows.Forms.TabPage
    Friend WithEvents tab_PreVendas As System.Windows.Forms.TabControl
    Friend WithEvents btn_Ratear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Todos As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Nenhum As System.Windows.Forms.ToolStripButton
    Friend WithEvents dgv_PreVenda As System.Windows.Forms.DataGridView
    Friend WithEvents gb_Titulos As System.Windows.Forms.GroupBox
    Friend WithEvents dgv_Nova_PreVenda As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dgv_PreVenda_Itens As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents btn_Vendedor As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents CD_PRE_VENDA_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ITEM_NOVO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_PRODUTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_PRE_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_CLIENTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_CLIENTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_VENDEDOR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_VENDEDOR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_GERAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_PRE_VENDA_ORIGEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ITEM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_PRODUTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_PRODUTO_NOVA_PRE_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_ITEM_NOVA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PR_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PR_ACRESCIMO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_ACRESCIMO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_CANCELADO As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents X_ITEM_CANCELADO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
