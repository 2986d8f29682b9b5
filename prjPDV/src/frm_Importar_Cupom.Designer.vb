Partial Class frm_Importar_Cupom
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Cupom))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.btn_Gerar_Arquivo = New System.Windows.Forms.ToolStripButton()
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
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_FrPagto = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_FrPagto = New System.Windows.Forms.Button()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.txt_FrPagto = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.txt_VlInicial = New System.Windows.Forms.TextBox()
        Me.txt_VlFinal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.gb_Titulos = New System.Windows.Forms.GroupBox()
        Me.lbl_NrDocumentos = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lbl_VlGerar = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lbl_VlPesquisado = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnl_Titulos = New System.Windows.Forms.Panel()
        Me.tab_Titulos = New System.Windows.Forms.TabControl()
        Me.tab_Cupom_Importar = New System.Windows.Forms.TabPage()
        Me.dgv_Cupom = New System.Windows.Forms.DataGridView()
        Me.CD_PDV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CARTEIRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FORMA_PAGAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CUPOM_FISCAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IMPRESSORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_IMPRESSORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_SERIE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_CUPOM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_GERAR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ACRESCIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Cupom_Importados = New System.Windows.Forms.TabPage()
        Me.dgv_Cupom_Importado = New System.Windows.Forms.DataGridView()
        Me.CD_PDV_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DOCUMENTO_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CARTEIRA_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FORMA_PAGAMENTO_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_LANCAMENTO_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CUPOM_FISCAL_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CLIENTE_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLIENTE_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IMPRESSORA_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_IMPRESSORA_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_SERIE_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_CUPOM_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_IMPORTADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.gb_Filtro.SuspendLayout()
        Me.gb_Titulos.SuspendLayout()
        Me.pnl_Titulos.SuspendLayout()
        Me.tab_Titulos.SuspendLayout()
        Me.tab_Cupom_Importar.SuspendLayout()
        CType(Me.dgv_Cupom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Cupom_Importados.SuspendLayout()
        CType(Me.dgv_Cupom_Importado, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Limpar, Me.btn_Gerar_Arquivo, Me.separador1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator3, Me.btn_Sair, Me.ToolStripSeparator4, Me.btn_Todos, Me.btn_Nenhum, Me.ToolStripSeparator5})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(1028, 25)
        Me.nav_Bar.TabIndex = 0
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(45, 22)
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
        'btn_Gerar_Arquivo
        '
        Me.btn_Gerar_Arquivo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Arquivo.Image = CType(resources.GetObject("btn_Gerar_Arquivo.Image"), System.Drawing.Image)
        Me.btn_Gerar_Arquivo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Arquivo.Name = "btn_Gerar_Arquivo"
        Me.btn_Gerar_Arquivo.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Arquivo.ToolTipText = "Confirmar Importação"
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
        Me.gb_Filtro.Controls.Add(Me.Label7)
        Me.gb_Filtro.Controls.Add(Me.txt_Vendedor)
        Me.gb_Filtro.Controls.Add(Me.Label19)
        Me.gb_Filtro.Controls.Add(Me.txt_Carteira)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.gb_Filtro.Controls.Add(Me.Label17)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Final)
        Me.gb_Filtro.Controls.Add(Me.btn_Carteira)
        Me.gb_Filtro.Controls.Add(Me.Label3)
        Me.gb_Filtro.Controls.Add(Me.lbl_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.Label5)
        Me.gb_Filtro.Controls.Add(Me.lbl_Carteira)
        Me.gb_Filtro.Controls.Add(Me.lbl_Entidade)
        Me.gb_Filtro.Controls.Add(Me.btn_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.btn_Entidade)
        Me.gb_Filtro.Controls.Add(Me.txt_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.Label8)
        Me.gb_Filtro.Controls.Add(Me.txt_Entidade)
        Me.gb_Filtro.Controls.Add(Me.lbl_Filial)
        Me.gb_Filtro.Controls.Add(Me.btn_Filial)
        Me.gb_Filtro.Controls.Add(Me.Label4)
        Me.gb_Filtro.Controls.Add(Me.txt_Filial)
        Me.gb_Filtro.Controls.Add(Me.lbl_Empresa)
        Me.gb_Filtro.Controls.Add(Me.btn_Empresa)
        Me.gb_Filtro.Controls.Add(Me.Label6)
        Me.gb_Filtro.Controls.Add(Me.txt_Empresa)
        Me.gb_Filtro.Controls.Add(Me.txt_VlInicial)
        Me.gb_Filtro.Controls.Add(Me.txt_VlFinal)
        Me.gb_Filtro.Controls.Add(Me.Label1)
        Me.gb_Filtro.Controls.Add(Me.Label2)
        Me.gb_Filtro.Controls.Add(Me.txt_DtInicial)
        Me.gb_Filtro.Controls.Add(Me.txt_DtFinal)
        Me.gb_Filtro.Controls.Add(Me.Label15)
        Me.gb_Filtro.Controls.Add(Me.Label14)
        Me.gb_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_Filtro.Location = New System.Drawing.Point(0, 25)
        Me.gb_Filtro.Name = "gb_Filtro"
        Me.gb_Filtro.Size = New System.Drawing.Size(1028, 251)
        Me.gb_Filtro.TabIndex = 1
        Me.gb_Filtro.TabStop = False
        Me.gb_Filtro.Text = " Filtros "
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(251, 216)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(88, 17)
        Me.lbl_Vendedor.TabIndex = 113
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(212, 211)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(35, 23)
        Me.btn_Vendedor.TabIndex = 17
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(57, 216)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 17)
        Me.Label7.TabIndex = 112
        Me.Label7.Text = "Vendedor"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(152, 212)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 24)
        Me.txt_Vendedor.TabIndex = 16
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(7, 192)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(135, 17)
        Me.Label19.TabIndex = 108
        Me.Label19.Text = "Forma Pagamento"
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(152, 164)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 24)
        Me.txt_Carteira.TabIndex = 12
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(152, 68)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 24)
        Me.txt_NrDocumento_Inicial.TabIndex = 4
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(65, 168)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(63, 17)
        Me.Label17.TabIndex = 106
        Me.Label17.Text = "Carteira"
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(309, 68)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 24)
        Me.txt_NrDocumento_Final.TabIndex = 5
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(212, 163)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(35, 23)
        Me.btn_Carteira.TabIndex = 13
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(270, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 17)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "à"
        '
        'lbl_FrPagto
        '
        Me.lbl_FrPagto.AutoSize = True
        Me.lbl_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FrPagto.Location = New System.Drawing.Point(252, 192)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Size = New System.Drawing.Size(177, 17)
        Me.lbl_FrPagto.TabIndex = 109
        Me.lbl_FrPagto.Text = "FORMA DE PAGAMENTO"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(17, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(134, 17)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Número Documento"
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(252, 168)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(83, 17)
        Me.lbl_Carteira.TabIndex = 107
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(252, 144)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(83, 17)
        Me.lbl_Entidade.TabIndex = 89
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_FrPagto
        '
        Me.btn_FrPagto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FrPagto.Location = New System.Drawing.Point(212, 187)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Size = New System.Drawing.Size(35, 23)
        Me.btn_FrPagto.TabIndex = 15
        Me.btn_FrPagto.TabStop = False
        Me.btn_FrPagto.Text = "..."
        Me.btn_FrPagto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FrPagto.UseVisualStyleBackColor = True
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(212, 139)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(35, 23)
        Me.btn_Entidade.TabIndex = 11
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'txt_FrPagto
        '
        Me.txt_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FrPagto.Location = New System.Drawing.Point(152, 188)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Size = New System.Drawing.Size(60, 24)
        Me.txt_FrPagto.TabIndex = 14
        Me.txt_FrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(72, 144)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 17)
        Me.Label8.TabIndex = 88
        Me.Label8.Text = "Cliente"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(152, 140)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 24)
        Me.txt_Entidade.TabIndex = 10
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(252, 120)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(56, 17)
        Me.lbl_Filial.TabIndex = 87
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(212, 115)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(35, 23)
        Me.btn_Filial.TabIndex = 9
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(91, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 17)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(152, 116)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 24)
        Me.txt_Filial.TabIndex = 8
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(252, 96)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(76, 17)
        Me.lbl_Empresa.TabIndex = 85
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(212, 91)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(35, 23)
        Me.btn_Empresa.TabIndex = 7
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(70, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 17)
        Me.Label6.TabIndex = 84
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(152, 92)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 24)
        Me.txt_Empresa.TabIndex = 6
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_VlInicial
        '
        Me.txt_VlInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlInicial.Location = New System.Drawing.Point(152, 44)
        Me.txt_VlInicial.Name = "txt_VlInicial"
        Me.txt_VlInicial.Size = New System.Drawing.Size(86, 24)
        Me.txt_VlInicial.TabIndex = 2
        Me.txt_VlInicial.Text = "0,00"
        Me.txt_VlInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_VlFinal
        '
        Me.txt_VlFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFinal.Location = New System.Drawing.Point(309, 44)
        Me.txt_VlFinal.Name = "txt_VlFinal"
        Me.txt_VlFinal.Size = New System.Drawing.Size(86, 24)
        Me.txt_VlFinal.TabIndex = 3
        Me.txt_VlFinal.Text = "0,00"
        Me.txt_VlFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(270, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(15, 17)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "à"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(72, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Valor de"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(152, 20)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 24)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(309, 20)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 24)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(270, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(15, 17)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "à"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(32, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(109, 17)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Data de Emissão"
        '
        'gb_Titulos
        '
        Me.gb_Titulos.Controls.Add(Me.lbl_NrDocumentos)
        Me.gb_Titulos.Controls.Add(Me.Label16)
        Me.gb_Titulos.Controls.Add(Me.lbl_VlGerar)
        Me.gb_Titulos.Controls.Add(Me.Label12)
        Me.gb_Titulos.Controls.Add(Me.lbl_VlPesquisado)
        Me.gb_Titulos.Controls.Add(Me.Label9)
        Me.gb_Titulos.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gb_Titulos.Location = New System.Drawing.Point(3, 194)
        Me.gb_Titulos.Name = "gb_Titulos"
        Me.gb_Titulos.Size = New System.Drawing.Size(1014, 89)
        Me.gb_Titulos.TabIndex = 1
        Me.gb_Titulos.TabStop = False
        Me.gb_Titulos.Text = " Dados para Gerar "
        '
        'lbl_NrDocumentos
        '
        Me.lbl_NrDocumentos.Location = New System.Drawing.Point(191, 59)
        Me.lbl_NrDocumentos.Name = "lbl_NrDocumentos"
        Me.lbl_NrDocumentos.Size = New System.Drawing.Size(75, 17)
        Me.lbl_NrDocumentos.TabIndex = 5
        Me.lbl_NrDocumentos.Text = "0"
        Me.lbl_NrDocumentos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(176, 17)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Número de Documentos"
        '
        'lbl_VlGerar
        '
        Me.lbl_VlGerar.Location = New System.Drawing.Point(191, 39)
        Me.lbl_VlGerar.Name = "lbl_VlGerar"
        Me.lbl_VlGerar.Size = New System.Drawing.Size(75, 20)
        Me.lbl_VlGerar.TabIndex = 3
        Me.lbl_VlGerar.Text = "0,00"
        Me.lbl_VlGerar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(67, 39)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(98, 17)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Valor à Gerar"
        '
        'lbl_VlPesquisado
        '
        Me.lbl_VlPesquisado.Location = New System.Drawing.Point(191, 20)
        Me.lbl_VlPesquisado.Name = "lbl_VlPesquisado"
        Me.lbl_VlPesquisado.Size = New System.Drawing.Size(75, 19)
        Me.lbl_VlPesquisado.TabIndex = 1
        Me.lbl_VlPesquisado.Text = "0,00"
        Me.lbl_VlPesquisado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(45, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Valor Pesquisado"
        '
        'pnl_Titulos
        '
        Me.pnl_Titulos.Controls.Add(Me.tab_Titulos)
        Me.pnl_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Titulos.Location = New System.Drawing.Point(0, 276)
        Me.pnl_Titulos.Name = "pnl_Titulos"
        Me.pnl_Titulos.Size = New System.Drawing.Size(1028, 316)
        Me.pnl_Titulos.TabIndex = 103
        '
        'tab_Titulos
        '
        Me.tab_Titulos.Controls.Add(Me.tab_Cupom_Importar)
        Me.tab_Titulos.Controls.Add(Me.tab_Cupom_Importados)
        Me.tab_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Titulos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Titulos.Location = New System.Drawing.Point(0, 0)
        Me.tab_Titulos.Name = "tab_Titulos"
        Me.tab_Titulos.SelectedIndex = 0
        Me.tab_Titulos.Size = New System.Drawing.Size(1028, 316)
        Me.tab_Titulos.TabIndex = 0
        '
        'tab_Cupom_Importar
        '
        Me.tab_Cupom_Importar.Controls.Add(Me.dgv_Cupom)
        Me.tab_Cupom_Importar.Controls.Add(Me.gb_Titulos)
        Me.tab_Cupom_Importar.Location = New System.Drawing.Point(4, 26)
        Me.tab_Cupom_Importar.Name = "tab_Cupom_Importar"
        Me.tab_Cupom_Importar.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Cupom_Importar.Size = New System.Drawing.Size(1020, 286)
        Me.tab_Cupom_Importar.TabIndex = 0
        Me.tab_Cupom_Importar.Text = "Relação de Cupons Emitidos"
        Me.tab_Cupom_Importar.UseVisualStyleBackColor = True
        '
        'dgv_Cupom
        '
        Me.dgv_Cupom.AllowUserToAddRows = False
        Me.dgv_Cupom.AllowUserToDeleteRows = False
        Me.dgv_Cupom.AllowUserToOrderColumns = True
        Me.dgv_Cupom.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Cupom.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Cupom.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PDV, Me.CD_FILIAL, Me.CD_CARTEIRA, Me.DS_FORMA_PAGAMENTO, Me.DT_LANCAMENTO, Me.NR_CUPOM_FISCAL, Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.CD_IMPRESSORA, Me.DS_IMPRESSORA, Me.NR_SERIE, Me.VL_TOTAL_CUPOM, Me.X_GERAR, Me.VL_DESCONTO, Me.VL_ACRESCIMO})
        Me.dgv_Cupom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Cupom.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Cupom.MultiSelect = False
        Me.dgv_Cupom.Name = "dgv_Cupom"
        Me.dgv_Cupom.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Cupom.Size = New System.Drawing.Size(1014, 191)
        Me.dgv_Cupom.TabIndex = 0
        '
        'CD_PDV
        '
        Me.CD_PDV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PDV.DataPropertyName = "CD_PDV"
        Me.CD_PDV.HeaderText = "Cód."
        Me.CD_PDV.Name = "CD_PDV"
        Me.CD_PDV.ReadOnly = True
        Me.CD_PDV.Width = 40
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        Me.CD_FILIAL.HeaderText = "Filial"
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.ReadOnly = True
        Me.CD_FILIAL.Width = 50
        '
        'CD_CARTEIRA
        '
        Me.CD_CARTEIRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CARTEIRA.DataPropertyName = "CD_CARTEIRA"
        Me.CD_CARTEIRA.HeaderText = "Carteira"
        Me.CD_CARTEIRA.Name = "CD_CARTEIRA"
        Me.CD_CARTEIRA.ReadOnly = True
        Me.CD_CARTEIRA.Width = 70
        '
        'DS_FORMA_PAGAMENTO
        '
        Me.DS_FORMA_PAGAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FORMA_PAGAMENTO.DataPropertyName = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO.HeaderText = "Fr. Pagto."
        Me.DS_FORMA_PAGAMENTO.Name = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO.ReadOnly = True
        '
        'DT_LANCAMENTO
        '
        Me.DT_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_LANCAMENTO.DataPropertyName = "DT_LANCAMENTO"
        Me.DT_LANCAMENTO.HeaderText = "Emissão"
        Me.DT_LANCAMENTO.Name = "DT_LANCAMENTO"
        Me.DT_LANCAMENTO.ReadOnly = True
        Me.DT_LANCAMENTO.Width = 85
        '
        'NR_CUPOM_FISCAL
        '
        Me.NR_CUPOM_FISCAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CUPOM_FISCAL.DataPropertyName = "NR_CUPOM_FISCAL"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_CUPOM_FISCAL.DefaultCellStyle = DataGridViewCellStyle1
        Me.NR_CUPOM_FISCAL.HeaderText = "Nr. Cupom"
        Me.NR_CUPOM_FISCAL.Name = "NR_CUPOM_FISCAL"
        Me.NR_CUPOM_FISCAL.ReadOnly = True
        Me.NR_CUPOM_FISCAL.Width = 125
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        Me.CD_ENTIDADE.HeaderText = "Cód."
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.ReadOnly = True
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        Me.DS_ENTIDADE.HeaderText = "Cliente"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        Me.DS_ENTIDADE.ReadOnly = True
        '
        'CD_IMPRESSORA
        '
        Me.CD_IMPRESSORA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IMPRESSORA.DataPropertyName = "CD_IMPRESSORA"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_IMPRESSORA.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_IMPRESSORA.HeaderText = "Cód."
        Me.CD_IMPRESSORA.Name = "CD_IMPRESSORA"
        Me.CD_IMPRESSORA.Width = 60
        '
        'DS_IMPRESSORA
        '
        Me.DS_IMPRESSORA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_IMPRESSORA.DataPropertyName = "DS_IMPRESSORA"
        Me.DS_IMPRESSORA.HeaderText = "Impressora"
        Me.DS_IMPRESSORA.Name = "DS_IMPRESSORA"
        Me.DS_IMPRESSORA.Width = 150
        '
        'NR_SERIE
        '
        Me.NR_SERIE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_SERIE.DataPropertyName = "NR_SERIE"
        Me.NR_SERIE.HeaderText = "Série"
        Me.NR_SERIE.Name = "NR_SERIE"
        Me.NR_SERIE.Width = 150
        '
        'VL_TOTAL_CUPOM
        '
        Me.VL_TOTAL_CUPOM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_CUPOM.DataPropertyName = "VL_TOTAL_CUPOM"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_CUPOM.DefaultCellStyle = DataGridViewCellStyle3
        Me.VL_TOTAL_CUPOM.HeaderText = "Vl. Total"
        Me.VL_TOTAL_CUPOM.Name = "VL_TOTAL_CUPOM"
        Me.VL_TOTAL_CUPOM.ReadOnly = True
        '
        'X_GERAR
        '
        Me.X_GERAR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_GERAR.DataPropertyName = "X_GERAR"
        Me.X_GERAR.HeaderText = "Gerar"
        Me.X_GERAR.Name = "X_GERAR"
        Me.X_GERAR.Width = 75
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        Me.VL_DESCONTO.HeaderText = "VL_DESCONTO"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.Visible = False
        Me.VL_DESCONTO.Width = 110
        '
        'VL_ACRESCIMO
        '
        Me.VL_ACRESCIMO.DataPropertyName = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.HeaderText = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.Name = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.Visible = False
        Me.VL_ACRESCIMO.Width = 118
        '
        'tab_Cupom_Importados
        '
        Me.tab_Cupom_Importados.Controls.Add(Me.dgv_Cupom_Importado)
        Me.tab_Cupom_Importados.Location = New System.Drawing.Point(4, 26)
        Me.tab_Cupom_Importados.Name = "tab_Cupom_Importados"
        Me.tab_Cupom_Importados.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Cupom_Importados.Size = New System.Drawing.Size(1020, 286)
        Me.tab_Cupom_Importados.TabIndex = 1
        Me.tab_Cupom_Importados.Text = "Relação Cupons [Referênciados/Devolvidos]"
        Me.tab_Cupom_Importados.UseVisualStyleBackColor = True
        '
        'dgv_Cupom_Importado
        '
        Me.dgv_Cupom_Importado.AllowUserToAddRows = False
        Me.dgv_Cupom_Importado.AllowUserToDeleteRows = False
        Me.dgv_Cupom_Importado.AllowUserToOrderColumns = True
        Me.dgv_Cupom_Importado.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Cupom_Importado.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Cupom_Importado.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_PDV_IMPORTADO, Me.CD_FILIAL_IMPORTADO, Me.DT_EMISSAO_NF, Me.NR_DOCUMENTO_NF, Me.CD_CARTEIRA_IMPORTADO, Me.DS_FORMA_PAGAMENTO_IMPORTADO, Me.DT_LANCAMENTO_IMPORTADO, Me.NR_CUPOM_FISCAL_IMPORTADO, Me.CD_CLIENTE_IMPORTADO, Me.DS_CLIENTE_IMPORTADO, Me.CD_IMPRESSORA_IMPORTADO, Me.DS_IMPRESSORA_IMPORTADO, Me.NR_SERIE_IMPORTADO, Me.VL_TOTAL_CUPOM_IMPORTADO, Me.VL_DESCONTO_IMPORTADO})
        Me.dgv_Cupom_Importado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Cupom_Importado.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Cupom_Importado.MultiSelect = False
        Me.dgv_Cupom_Importado.Name = "dgv_Cupom_Importado"
        Me.dgv_Cupom_Importado.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Cupom_Importado.Size = New System.Drawing.Size(1014, 280)
        Me.dgv_Cupom_Importado.TabIndex = 1
        '
        'CD_PDV_IMPORTADO
        '
        Me.CD_PDV_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PDV_IMPORTADO.DataPropertyName = "CD_PDV"
        Me.CD_PDV_IMPORTADO.HeaderText = "Cód."
        Me.CD_PDV_IMPORTADO.Name = "CD_PDV_IMPORTADO"
        Me.CD_PDV_IMPORTADO.ReadOnly = True
        Me.CD_PDV_IMPORTADO.Width = 40
        '
        'CD_FILIAL_IMPORTADO
        '
        Me.CD_FILIAL_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL_IMPORTADO.DataPropertyName = "CD_FILIAL"
        Me.CD_FILIAL_IMPORTADO.HeaderText = "Filial"
        Me.CD_FILIAL_IMPORTADO.Name = "CD_FILIAL_IMPORTADO"
        Me.CD_FILIAL_IMPORTADO.ReadOnly = True
        Me.CD_FILIAL_IMPORTADO.Width = 50
        '
        'DT_EMISSAO_NF
        '
        Me.DT_EMISSAO_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_NF.DataPropertyName = "DT_EMISSAO_NF"
        Me.DT_EMISSAO_NF.HeaderText = "Dt. Emissão NF"
        Me.DT_EMISSAO_NF.Name = "DT_EMISSAO_NF"
        '
        'NR_DOCUMENTO_NF
        '
        Me.NR_DOCUMENTO_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO_NF.DataPropertyName = "NR_DOCUMENTO_NF"
        Me.NR_DOCUMENTO_NF.HeaderText = "Documento NF"
        Me.NR_DOCUMENTO_NF.Name = "NR_DOCUMENTO_NF"
        '
        'CD_CARTEIRA_IMPORTADO
        '
        Me.CD_CARTEIRA_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CARTEIRA_IMPORTADO.DataPropertyName = "CD_CARTEIRA"
        Me.CD_CARTEIRA_IMPORTADO.HeaderText = "Carteira"
        Me.CD_CARTEIRA_IMPORTADO.Name = "CD_CARTEIRA_IMPORTADO"
        Me.CD_CARTEIRA_IMPORTADO.ReadOnly = True
        Me.CD_CARTEIRA_IMPORTADO.Width = 70
        '
        'DS_FORMA_PAGAMENTO_IMPORTADO
        '
        Me.DS_FORMA_PAGAMENTO_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FORMA_PAGAMENTO_IMPORTADO.DataPropertyName = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO_IMPORTADO.HeaderText = "Fr. Pagto."
        Me.DS_FORMA_PAGAMENTO_IMPORTADO.Name = "DS_FORMA_PAGAMENTO_IMPORTADO"
        Me.DS_FORMA_PAGAMENTO_IMPORTADO.ReadOnly = True
        '
        'DT_LANCAMENTO_IMPORTADO
        '
        Me.DT_LANCAMENTO_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_LANCAMENTO_IMPORTADO.DataPropertyName = "DT_LANCAMENTO"
        Me.DT_LANCAMENTO_IMPORTADO.HeaderText = "Emissão"
        Me.DT_LANCAMENTO_IMPORTADO.Name = "DT_LANCAMENTO_IMPORTADO"
        Me.DT_LANCAMENTO_IMPORTADO.ReadOnly = True
        Me.DT_LANCAMENTO_IMPORTADO.Width = 85
        '
        'NR_CUPOM_FISCAL_IMPORTADO
        '
        Me.NR_CUPOM_FISCAL_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CUPOM_FISCAL_IMPORTADO.DataPropertyName = "NR_CUPOM_FISCAL"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_CUPOM_FISCAL_IMPORTADO.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_CUPOM_FISCAL_IMPORTADO.HeaderText = "Nr. Cupom"
        Me.NR_CUPOM_FISCAL_IMPORTADO.Name = "NR_CUPOM_FISCAL_IMPORTADO"
        Me.NR_CUPOM_FISCAL_IMPORTADO.ReadOnly = True
        Me.NR_CUPOM_FISCAL_IMPORTADO.Width = 125
        '
        'CD_CLIENTE_IMPORTADO
        '
        Me.CD_CLIENTE_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CLIENTE_IMPORTADO.DataPropertyName = "CD_CLIENTE"
        Me.CD_CLIENTE_IMPORTADO.HeaderText = "Cód."
        Me.CD_CLIENTE_IMPORTADO.Name = "CD_CLIENTE_IMPORTADO"
        Me.CD_CLIENTE_IMPORTADO.ReadOnly = True
        Me.CD_CLIENTE_IMPORTADO.Width = 60
        '
        'DS_CLIENTE_IMPORTADO
        '
        Me.DS_CLIENTE_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CLIENTE_IMPORTADO.DataPropertyName = "DS_CLIENTE"
        Me.DS_CLIENTE_IMPORTADO.HeaderText = "Cliente"
        Me.DS_CLIENTE_IMPORTADO.Name = "DS_CLIENTE_IMPORTADO"
        Me.DS_CLIENTE_IMPORTADO.ReadOnly = True
        '
        'CD_IMPRESSORA_IMPORTADO
        '
        Me.CD_IMPRESSORA_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IMPRESSORA_IMPORTADO.DataPropertyName = "CD_IMPRESSORA"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_IMPRESSORA_IMPORTADO.DefaultCellStyle = DataGridViewCellStyle5
        Me.CD_IMPRESSORA_IMPORTADO.HeaderText = "Cód."
        Me.CD_IMPRESSORA_IMPORTADO.Name = "CD_IMPRESSORA_IMPORTADO"
        Me.CD_IMPRESSORA_IMPORTADO.Width = 60
        '
        'DS_IMPRESSORA_IMPORTADO
        '
        Me.DS_IMPRESSORA_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_IMPRESSORA_IMPORTADO.DataPropertyName = "DS_IMPRESSORA"
        Me.DS_IMPRESSORA_IMPORTADO.HeaderText = "Impressora"
        Me.DS_IMPRESSORA_IMPORTADO.Name = "DS_IMPRESSORA_IMPORTADO"
        Me.DS_IMPRESSORA_IMPORTADO.Width = 150
        '
        'NR_SERIE_IMPORTADO
        '
        Me.NR_SERIE_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_SERIE_IMPORTADO.DataPropertyName = "NR_SERIE"
        Me.NR_SERIE_IMPORTADO.HeaderText = "Série"
        Me.NR_SERIE_IMPORTADO.Name = "NR_SERIE_IMPORTADO"
        Me.NR_SERIE_IMPORTADO.Width = 150
        '
        'VL_TOTAL_CUPOM_IMPORTADO
        '
        Me.VL_TOTAL_CUPOM_IMPORTADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_CUPOM_IMPORTADO.DataPropertyName = "VL_TOTAL_CUPOM"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_CUPOM_IMPORTADO.DefaultCellStyle = DataGridViewCellStyle6
        Me.VL_TOTAL_CUPOM_IMPORTADO.HeaderText = "Vl. Total"
        Me.VL_TOTAL_CUPOM_IMPORTADO.Name = "VL_TOTAL_CUPOM_IMPORTADO"
        Me.VL_TOTAL_CUPOM_IMPORTADO.ReadOnly = True
        '
        'VL_DESCONTO_IMPORTADO
        '
        Me.VL_DESCONTO_IMPORTADO.DataPropertyName = "VL_DESCONTO"
        Me.VL_DESCONTO_IMPORTADO.HeaderText = "VL_DESCONTO"
        Me.VL_DESCONTO_IMPORTADO.Name = "VL_DESCONTO_IMPORTADO"
        Me.VL_DESCONTO_IMPORTADO.Visible = False
        Me.VL_DESCONTO_IMPORTADO.Width = 110
        '
        'frm_Importar_Cupom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 592)
        Me.Controls.Add(Me.pnl_Titulos)
        Me.Controls.Add(Me.gb_Filtro)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Importar_Cupom"
        Me.Tag = "2"
        Me.Text = "Importar Cupons Fiscais - Referenciar Cupom NF"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.gb_Filtro.ResumeLayout(False)
        Me.gb_Filtro.PerformLayout()
        Me.gb_Titulos.ResumeLayout(False)
        Me.gb_Titulos.PerformLayout()
        Me.pnl_Titulos.ResumeLayout(False)
        Me.tab_Titulos.ResumeLayout(False)
        Me.tab_Cupom_Importar.ResumeLayout(False)
        CType(Me.dgv_Cupom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Cupom_Importados.ResumeLayout(False)
        CType(Me.dgv_Cupom_Importado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
