Partial Class frm_PesqMateriais_Gravar_Itens
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PesqMateriais_Gravar_Itens))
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
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle54 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle56 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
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
        Me.pnl_Estoque = New System.Windows.Forms.Panel()
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_Estoque_Filial = New System.Windows.Forms.TabPage()
        Me.dgv_Estoque = New System.Windows.Forms.DataGridView()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO_ESTQOUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_COMPRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_PEDIDOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_PRE_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_REQUISICAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_TRANSFERENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Estoque_Totais = New System.Windows.Forms.DataGridView()
        Me.CD_FILIAL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FILIAL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICE_FILIAL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Tabela_Preco = New System.Windows.Forms.TabPage()
        Me.dgv_Tabela_Preco = New System.Windows.Forms.DataGridView()
        Me.CD_TABELA_PRECO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_TABELA_PRECO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FORMA_PAGAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UNIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PR_COMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.CD_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CODBARRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ABREVIATURA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MARCA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PESO_LIQUIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOCALIZACAO_ESTOQUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_DISPONIVEL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_MINIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_RED_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_COMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_MEDIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_REPOSICAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CERTIFICADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UF_CERTIFICADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CONTROLADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBSNF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PESO_BRUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA_DOIS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_GERENCIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_ICMS_DENTRO_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_IPI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_AGROTOXICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_MINIMO_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_NCM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_REPOSICAO_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA_DOIS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_TIPO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_INTELIGENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_FINAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_IPI_OLD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_EX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IM_FOTO = New System.Windows.Forms.DataGridViewImageColumn()
        Me.X_CALCULA_METRO_CUBICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CALCULA_METRO_QUADRADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_TIPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_TIPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_ATIVO_EXTENSO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.sta_Info.SuspendLayout()
        Me.pnl_Estoque.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_Estoque_Filial.SuspendLayout()
        CType(Me.dgv_Estoque, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Estoque_Totais, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Tabela_Preco.SuspendLayout()
        CType(Me.dgv_Tabela_Preco, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Panel1.Size = New System.Drawing.Size(1263, 96)
        Me.Panel1.TabIndex = 14
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_MultiSelecao, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Informacao, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(1263, 25)
        Me.Nav_Bar.TabIndex = 30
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
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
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
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "MATERIAL", "MATERIAL NF", "CÓDIGO DE BARRAS", "CÓDIGO DE IDENTIFICAÇÃO", "SUB-GRUPO", "MARCA", "OBSERVAÇÕES", "CÓDIGO INTELIGENTE", "TIPO ITEM", "TIPO PRODUTO"})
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
        Me.Panel2.Location = New System.Drawing.Point(0, 671)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1263, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 649)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(1263, 22)
        Me.sta_Info.TabIndex = 28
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
        'pnl_Estoque
        '
        Me.pnl_Estoque.Controls.Add(Me.tab_Principal)
        Me.pnl_Estoque.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Estoque.Location = New System.Drawing.Point(0, 454)
        Me.pnl_Estoque.Name = "pnl_Estoque"
        Me.pnl_Estoque.Size = New System.Drawing.Size(1263, 195)
        Me.pnl_Estoque.TabIndex = 102
        Me.pnl_Estoque.Visible = False
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_Estoque_Filial)
        Me.tab_Principal.Controls.Add(Me.tab_Tabela_Preco)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Principal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Principal.Location = New System.Drawing.Point(0, 0)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(1263, 195)
        Me.tab_Principal.TabIndex = 103
        '
        'tab_Estoque_Filial
        '
        Me.tab_Estoque_Filial.Controls.Add(Me.dgv_Estoque)
        Me.tab_Estoque_Filial.Controls.Add(Me.dgv_Estoque_Totais)
        Me.tab_Estoque_Filial.Location = New System.Drawing.Point(4, 22)
        Me.tab_Estoque_Filial.Name = "tab_Estoque_Filial"
        Me.tab_Estoque_Filial.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Estoque_Filial.Size = New System.Drawing.Size(1255, 169)
        Me.tab_Estoque_Filial.TabIndex = 0
        Me.tab_Estoque_Filial.Text = "Estoque por Filial"
        Me.tab_Estoque_Filial.UseVisualStyleBackColor = True
        '
        'dgv_Estoque
        '
        Me.dgv_Estoque.AllowUserToAddRows = False
        Me.dgv_Estoque.AllowUserToDeleteRows = False
        Me.dgv_Estoque.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Estoque.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Estoque.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Estoque.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_FILIAL, Me.DS_FILIAL, Me.CD_IDENTIFICACAO_ESTQOUE, Me.NR_QUANTIDADE_ORDEM_COMPRA, Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO, Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO, Me.NR_QUANTIDADE_ORCAMENTO, Me.NR_QUANTIDADE_ORDEM_SERVICO, Me.NR_QUANTIDADE_PEDIDOS, Me.NR_QUANTIDADE_PRE_VENDA, Me.NR_QUANTIDADE_REQUISICAO, Me.NR_QUANTIDADE_TRANSFERENCIA, Me.NR_ESTOQUE, Me.NR_TOTAL})
        Me.dgv_Estoque.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Estoque.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Estoque.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Estoque.MultiSelect = False
        Me.dgv_Estoque.Name = "dgv_Estoque"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Estoque.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Estoque.RowTemplate.Height = 16
        Me.dgv_Estoque.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Estoque.Size = New System.Drawing.Size(1249, 120)
        Me.dgv_Estoque.TabIndex = 106
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_FILIAL.HeaderText = "Cód."
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.Width = 40
        '
        'DS_FILIAL
        '
        Me.DS_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_FILIAL.DataPropertyName = "DS_FILIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_FILIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.DS_FILIAL.HeaderText = "Filial"
        Me.DS_FILIAL.Name = "DS_FILIAL"
        '
        'CD_IDENTIFICACAO_ESTQOUE
        '
        Me.CD_IDENTIFICACAO_ESTQOUE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO_ESTQOUE.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO_ESTQOUE.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO_ESTQOUE.Name = "CD_IDENTIFICACAO_ESTQOUE"
        Me.CD_IDENTIFICACAO_ESTQOUE.Width = 150
        '
        'NR_QUANTIDADE_ORDEM_COMPRA
        '
        Me.NR_QUANTIDADE_ORDEM_COMPRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_COMPRA.DataPropertyName = "NR_QUANTIDADE_ORDEM_COMPRA"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_COMPRA.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_QUANTIDADE_ORDEM_COMPRA.HeaderText = "Ordem Compra"
        Me.NR_QUANTIDADE_ORDEM_COMPRA.Name = "NR_QUANTIDADE_ORDEM_COMPRA"
        Me.NR_QUANTIDADE_ORDEM_COMPRA.Width = 120
        '
        'NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO
        '
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.DataPropertyName = "NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.DefaultCellStyle = DataGridViewCellStyle5
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.HeaderText = "O.P. Consumo"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.Name = "NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO.Width = 110
        '
        'NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO
        '
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.DataPropertyName = "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.DefaultCellStyle = DataGridViewCellStyle6
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.HeaderText = "O.P. Produção"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.Name = "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO.Width = 110
        '
        'NR_QUANTIDADE_ORCAMENTO
        '
        Me.NR_QUANTIDADE_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORCAMENTO.DataPropertyName = "NR_QUANTIDADE_ORCAMENTO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = "0"
        Me.NR_QUANTIDADE_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle7
        Me.NR_QUANTIDADE_ORCAMENTO.HeaderText = "Orçamento"
        Me.NR_QUANTIDADE_ORCAMENTO.Name = "NR_QUANTIDADE_ORCAMENTO"
        Me.NR_QUANTIDADE_ORCAMENTO.Width = 85
        '
        'NR_QUANTIDADE_ORDEM_SERVICO
        '
        Me.NR_QUANTIDADE_ORDEM_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_SERVICO.DataPropertyName = "NR_QUANTIDADE_ORDEM_SERVICO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_SERVICO.DefaultCellStyle = DataGridViewCellStyle8
        Me.NR_QUANTIDADE_ORDEM_SERVICO.HeaderText = "Or. Serviço"
        Me.NR_QUANTIDADE_ORDEM_SERVICO.Name = "NR_QUANTIDADE_ORDEM_SERVICO"
        '
        'NR_QUANTIDADE_PEDIDOS
        '
        Me.NR_QUANTIDADE_PEDIDOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_PEDIDOS.DataPropertyName = "NR_QUANTIDADE_PEDIDOS"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.NullValue = "0"
        Me.NR_QUANTIDADE_PEDIDOS.DefaultCellStyle = DataGridViewCellStyle9
        Me.NR_QUANTIDADE_PEDIDOS.HeaderText = "Pedidos"
        Me.NR_QUANTIDADE_PEDIDOS.Name = "NR_QUANTIDADE_PEDIDOS"
        Me.NR_QUANTIDADE_PEDIDOS.Width = 85
        '
        'NR_QUANTIDADE_PRE_VENDA
        '
        Me.NR_QUANTIDADE_PRE_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_PRE_VENDA.DataPropertyName = "NR_QUANTIDADE_PRE_VENDA"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        DataGridViewCellStyle10.NullValue = "0"
        Me.NR_QUANTIDADE_PRE_VENDA.DefaultCellStyle = DataGridViewCellStyle10
        Me.NR_QUANTIDADE_PRE_VENDA.HeaderText = "Pré-Venda"
        Me.NR_QUANTIDADE_PRE_VENDA.Name = "NR_QUANTIDADE_PRE_VENDA"
        Me.NR_QUANTIDADE_PRE_VENDA.Width = 85
        '
        'NR_QUANTIDADE_REQUISICAO
        '
        Me.NR_QUANTIDADE_REQUISICAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_REQUISICAO.DataPropertyName = "NR_QUANTIDADE_REQUISICAO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "N2"
        DataGridViewCellStyle11.NullValue = "0"
        Me.NR_QUANTIDADE_REQUISICAO.DefaultCellStyle = DataGridViewCellStyle11
        Me.NR_QUANTIDADE_REQUISICAO.HeaderText = "Requisição"
        Me.NR_QUANTIDADE_REQUISICAO.Name = "NR_QUANTIDADE_REQUISICAO"
        Me.NR_QUANTIDADE_REQUISICAO.Width = 85
        '
        'NR_QUANTIDADE_TRANSFERENCIA
        '
        Me.NR_QUANTIDADE_TRANSFERENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_TRANSFERENCIA.DataPropertyName = "NR_QUANTIDADE_TRANSFERENCIA"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        DataGridViewCellStyle12.NullValue = "0"
        Me.NR_QUANTIDADE_TRANSFERENCIA.DefaultCellStyle = DataGridViewCellStyle12
        Me.NR_QUANTIDADE_TRANSFERENCIA.HeaderText = "Solic. Transf."
        Me.NR_QUANTIDADE_TRANSFERENCIA.Name = "NR_QUANTIDADE_TRANSFERENCIA"
        Me.NR_QUANTIDADE_TRANSFERENCIA.Width = 110
        '
        'NR_ESTOQUE
        '
        Me.NR_ESTOQUE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE.DataPropertyName = "NR_ESTOQUE"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = "0"
        Me.NR_ESTOQUE.DefaultCellStyle = DataGridViewCellStyle13
        Me.NR_ESTOQUE.HeaderText = "Disponivel"
        Me.NR_ESTOQUE.Name = "NR_ESTOQUE"
        '
        'NR_TOTAL
        '
        Me.NR_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_TOTAL.DataPropertyName = "NR_ESTOQUE_DISPONIVEL"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "N2"
        DataGridViewCellStyle14.NullValue = "0"
        Me.NR_TOTAL.DefaultCellStyle = DataGridViewCellStyle14
        Me.NR_TOTAL.HeaderText = "Total"
        Me.NR_TOTAL.Name = "NR_TOTAL"
        '
        'dgv_Estoque_Totais
        '
        Me.dgv_Estoque_Totais.AllowUserToAddRows = False
        Me.dgv_Estoque_Totais.AllowUserToDeleteRows = False
        Me.dgv_Estoque_Totais.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Estoque_Totais.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Estoque_Totais.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Estoque_Totais.ColumnHeadersVisible = False
        Me.dgv_Estoque_Totais.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_FILIAL_TOTAL, Me.DS_FILIAL_TOTAL, Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL, Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL, Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL, Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL, Me.NR_QUANTIDADE_ORCAMENTO_TOTAL, Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL, Me.NR_QUANTIDADE_PEDIDOS_TOTAL, Me.NR_QUANTIDADE_PRE_VENDA_TOTAL, Me.NR_QUANTIDADE_REQUISICAO_TOTAL, Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL, Me.NR_ESTOQUE_TOTAL, Me.NR_ESTOQUE_DISPONIVEL_TOTAL, Me.NR_INDICE_FILIAL_TOTAL})
        Me.dgv_Estoque_Totais.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgv_Estoque_Totais.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Estoque_Totais.Location = New System.Drawing.Point(3, 123)
        Me.dgv_Estoque_Totais.MultiSelect = False
        Me.dgv_Estoque_Totais.Name = "dgv_Estoque_Totais"
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Estoque_Totais.RowsDefaultCellStyle = DataGridViewCellStyle15
        Me.dgv_Estoque_Totais.RowTemplate.Height = 16
        Me.dgv_Estoque_Totais.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Estoque_Totais.Size = New System.Drawing.Size(1249, 43)
        Me.dgv_Estoque_Totais.TabIndex = 105
        '
        'CD_FILIAL_TOTAL
        '
        Me.CD_FILIAL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL_TOTAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL_TOTAL.DefaultCellStyle = DataGridViewCellStyle16
        Me.CD_FILIAL_TOTAL.HeaderText = "Cód."
        Me.CD_FILIAL_TOTAL.Name = "CD_FILIAL_TOTAL"
        Me.CD_FILIAL_TOTAL.Width = 40
        '
        'DS_FILIAL_TOTAL
        '
        Me.DS_FILIAL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_FILIAL_TOTAL.DataPropertyName = "DS_FILIAL"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_FILIAL_TOTAL.DefaultCellStyle = DataGridViewCellStyle17
        Me.DS_FILIAL_TOTAL.HeaderText = "Filial"
        Me.DS_FILIAL_TOTAL.Name = "DS_FILIAL_TOTAL"
        '
        'CD_IDENTIFICACAO_ESTOQUE_TOTAL
        '
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL.Name = "CD_IDENTIFICACAO_ESTOQUE_TOTAL"
        Me.CD_IDENTIFICACAO_ESTOQUE_TOTAL.Width = 150
        '
        'NR_QUANTIDADE_ORDEM_COMPRA_TOTAL
        '
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.DataPropertyName = "NR_QUANTIDADE_ORDEM_COMPRA"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N2"
        DataGridViewCellStyle18.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.DefaultCellStyle = DataGridViewCellStyle18
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.HeaderText = "Ordem Compra"
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.Name = "NR_QUANTIDADE_ORDEM_COMPRA_TOTAL"
        Me.NR_QUANTIDADE_ORDEM_COMPRA_TOTAL.Width = 120
        '
        'NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL
        '
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.DataPropertyName = "NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Format = "N2"
        DataGridViewCellStyle19.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.DefaultCellStyle = DataGridViewCellStyle19
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.HeaderText = "O.P. Consumo"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.Name = "NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_CONSUMO_TOTAL.Width = 110
        '
        'NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL
        '
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.DataPropertyName = "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "N2"
        DataGridViewCellStyle20.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.DefaultCellStyle = DataGridViewCellStyle20
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.HeaderText = "O.P. Produção"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.Name = "NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL"
        Me.NR_QUANTIDADE_ORDEM_PRODUCAO_PRODUZIDO_TOTAL.Width = 110
        '
        'NR_QUANTIDADE_ORCAMENTO_TOTAL
        '
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.DataPropertyName = "NR_QUANTIDADE_ORCAMENTO"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Format = "N2"
        DataGridViewCellStyle21.NullValue = "0"
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.DefaultCellStyle = DataGridViewCellStyle21
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.HeaderText = "Orçamento"
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.Name = "NR_QUANTIDADE_ORCAMENTO_TOTAL"
        Me.NR_QUANTIDADE_ORCAMENTO_TOTAL.Width = 85
        '
        'NR_QUANTIDADE_ORDEM_SERVICO_TOTAL
        '
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL.DataPropertyName = "NR_QUANTIDADE_ORDEM_SERVICO"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "N2"
        DataGridViewCellStyle22.NullValue = "0"
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL.DefaultCellStyle = DataGridViewCellStyle22
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL.HeaderText = "Or. Serviço"
        Me.NR_QUANTIDADE_ORDEM_SERVICO_TOTAL.Name = "NR_QUANTIDADE_ORDEM_SERVICO_TOTAL"
        '
        'NR_QUANTIDADE_PEDIDOS_TOTAL
        '
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.DataPropertyName = "NR_QUANTIDADE_PEDIDOS"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "N2"
        DataGridViewCellStyle23.NullValue = "0"
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.DefaultCellStyle = DataGridViewCellStyle23
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.HeaderText = "Pedidos"
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.Name = "NR_QUANTIDADE_PEDIDOS_TOTAL"
        Me.NR_QUANTIDADE_PEDIDOS_TOTAL.Width = 85
        '
        'NR_QUANTIDADE_PRE_VENDA_TOTAL
        '
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.DataPropertyName = "NR_QUANTIDADE_PRE_VENDA"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Format = "N2"
        DataGridViewCellStyle24.NullValue = "0"
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.DefaultCellStyle = DataGridViewCellStyle24
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.HeaderText = "Pré-Venda"
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.Name = "NR_QUANTIDADE_PRE_VENDA_TOTAL"
        Me.NR_QUANTIDADE_PRE_VENDA_TOTAL.Width = 85
        '
        'NR_QUANTIDADE_REQUISICAO_TOTAL
        '
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.DataPropertyName = "NR_QUANTIDADE_REQUISICAO"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Format = "N2"
        DataGridViewCellStyle25.NullValue = "0"
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.DefaultCellStyle = DataGridViewCellStyle25
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.HeaderText = "Requisição"
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.Name = "NR_QUANTIDADE_REQUISICAO_TOTAL"
        Me.NR_QUANTIDADE_REQUISICAO_TOTAL.Width = 85
        '
        'NR_ESTOQUE_TOTAL
        '
        Me.NR_ESTOQUE_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_TOTAL.DataPropertyName = "NR_ESTOQUE"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.Format = "N2"
        DataGridViewCellStyle26.NullValue = "0"
        Me.NR_ESTOQUE_TOTAL.DefaultCellStyle = DataGridViewCellStyle26
        Me.NR_ESTOQUE_TOTAL.HeaderText = "Disponivel"
        Me.NR_ESTOQUE_TOTAL.Name = "NR_ESTOQUE_TOTAL"
        '
        'NR_QUANTIDADE_TRANSFERENCIA_TOTAL
        '
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.DataPropertyName = "NR_QUANTIDADE_TRANSFERENCIA"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Format = "N2"
        DataGridViewCellStyle27.NullValue = "0"
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.DefaultCellStyle = DataGridViewCellStyle27
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.HeaderText = "Solic. Transf."
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.Name = "NR_QUANTIDADE_TRANSFERENCIA_TOTAL"
        Me.NR_QUANTIDADE_TRANSFERENCIA_TOTAL.Width = 110
        '
        'NR_ESTOQUE_DISPONIVEL_TOTAL
        '
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL.DataPropertyName = "NR_ESTOQUE_DISPONIVEL"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle28.Format = "N2"
        DataGridViewCellStyle28.NullValue = "0"
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL.DefaultCellStyle = DataGridViewCellStyle28
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL.HeaderText = "Total"
        Me.NR_ESTOQUE_DISPONIVEL_TOTAL.Name = "NR_ESTOQUE_DISPONIVEL_TOTAL"
        '
        'NR_INDICE_FILIAL_TOTAL
        '
        Me.NR_INDICE_FILIAL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_INDICE_FILIAL_TOTAL.DataPropertyName = "NR_INDICE_FILIAL"
        Me.NR_INDICE_FILIAL_TOTAL.HeaderText = "Indíce"
        Me.NR_INDICE_FILIAL_TOTAL.Name = "NR_INDICE_FILIAL_TOTAL"
        Me.NR_INDICE_FILIAL_TOTAL.Visible = False
        Me.NR_INDICE_FILIAL_TOTAL.Width = 40
        '
        'tab_Tabela_Preco
        '
        Me.tab_Tabela_Preco.Controls.Add(Me.dgv_Tabela_Preco)
        Me.tab_Tabela_Preco.Location = New System.Drawing.Point(4, 22)
        Me.tab_Tabela_Preco.Name = "tab_Tabela_Preco"
        Me.tab_Tabela_Preco.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Tabela_Preco.Size = New System.Drawing.Size(1255, 169)
        Me.tab_Tabela_Preco.TabIndex = 1
        Me.tab_Tabela_Preco.Text = "Tabela de Preço"
        Me.tab_Tabela_Preco.UseVisualStyleBackColor = True
        '
        'dgv_Tabela_Preco
        '
        Me.dgv_Tabela_Preco.AllowUserToAddRows = False
        Me.dgv_Tabela_Preco.AllowUserToDeleteRows = False
        Me.dgv_Tabela_Preco.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Tabela_Preco.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Tabela_Preco.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Tabela_Preco.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_TABELA_PRECO, Me.DS_TABELA_PRECO, Me.CD_ITEM, Me.DS_FORMA_PAGAMENTO, Me.DS_UNIDADE, Me.VL_UNITARIO, Me.PR_COMISSAO})
        Me.dgv_Tabela_Preco.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Tabela_Preco.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Tabela_Preco.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Tabela_Preco.Name = "dgv_Tabela_Preco"
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Tabela_Preco.RowsDefaultCellStyle = DataGridViewCellStyle29
        Me.dgv_Tabela_Preco.RowTemplate.Height = 16
        Me.dgv_Tabela_Preco.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Tabela_Preco.Size = New System.Drawing.Size(1249, 163)
        Me.dgv_Tabela_Preco.TabIndex = 26
        '
        'CD_TABELA_PRECO
        '
        Me.CD_TABELA_PRECO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_TABELA_PRECO.DataPropertyName = "CD_TABELA_PRECO"
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_TABELA_PRECO.DefaultCellStyle = DataGridViewCellStyle30
        Me.CD_TABELA_PRECO.HeaderText = "Cód."
        Me.CD_TABELA_PRECO.Name = "CD_TABELA_PRECO"
        Me.CD_TABELA_PRECO.Width = 50
        '
        'DS_TABELA_PRECO
        '
        Me.DS_TABELA_PRECO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_TABELA_PRECO.DataPropertyName = "DS_TABELA_PRECO"
        Me.DS_TABELA_PRECO.HeaderText = "Tabela"
        Me.DS_TABELA_PRECO.Name = "DS_TABELA_PRECO"
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle31
        Me.CD_ITEM.FillWeight = 10.15228!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 75
        '
        'DS_FORMA_PAGAMENTO
        '
        Me.DS_FORMA_PAGAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FORMA_PAGAMENTO.DataPropertyName = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO.HeaderText = "Fr. Pagamento"
        Me.DS_FORMA_PAGAMENTO.Name = "DS_FORMA_PAGAMENTO"
        Me.DS_FORMA_PAGAMENTO.Width = 250
        '
        'DS_UNIDADE
        '
        Me.DS_UNIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UNIDADE.DataPropertyName = "DS_UNIDADE"
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_UNIDADE.DefaultCellStyle = DataGridViewCellStyle32
        Me.DS_UNIDADE.HeaderText = "Und."
        Me.DS_UNIDADE.Name = "DS_UNIDADE"
        Me.DS_UNIDADE.Width = 50
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle33.Format = "N2"
        DataGridViewCellStyle33.NullValue = Nothing
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle33
        Me.VL_UNITARIO.HeaderText = "Valor Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        Me.VL_UNITARIO.Width = 150
        '
        'PR_COMISSAO
        '
        Me.PR_COMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_COMISSAO.DataPropertyName = "PR_COMISSAO"
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PR_COMISSAO.DefaultCellStyle = DataGridViewCellStyle34
        Me.PR_COMISSAO.HeaderText = "% Comissão"
        Me.PR_COMISSAO.Name = "PR_COMISSAO"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_MATERIAL, Me.CD_IDENTIFICACAO, Me.CD_CODBARRA, Me.DS_MATERIAL, Me.DS_MATERIAL_NF, Me.DS_ABREVIATURA, Me.DS_MARCA, Me.NR_INDICE, Me.NR_PESO_LIQUIDO, Me.DS_LOCALIZACAO_ESTOQUE, Me.NR_ESTOQUE_DISPONIVEL, Me.NR_ESTOQUE_MINIMO, Me.VL_VENDA, Me.NR_QUANTIDADE_VENDA, Me.DS_OBS_VENDA, Me.NR_PERCENTUAL_RED_ICMS, Me.NR_PERCENTUAL_COMISSAO, Me.VL_CUSTO_MEDIO, Me.VL_CUSTO_REPOSICAO, Me.NR_CERTIFICADO, Me.DS_UF_CERTIFICADO, Me.X_CONTROLADO, Me.DS_OBSNF, Me.NR_PESO_BRUTO, Me.VL_VENDA_DOIS, Me.VL_CUSTO_GERENCIAL, Me.AL_ICMS_DENTRO_UF, Me.NR_MARGEM_SITUACAO_TRIBUTARIA, Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES, Me.AL_IPI, Me.X_AGROTOXICO, Me.VL_MINIMO_VENDA, Me.CD_NCM, Me.VL_CUSTO_REPOSICAO_MATERIAL, Me.VL_VENDA_DOIS_MATERIAL, Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO, Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO, Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO, Me.CD_SUBGRUPO, Me.DS_SUBGRUPO, Me.CD_TIPO_ITEM, Me.DS_OBS, Me.CD_INTELIGENTE, Me.VL_CUSTO_FINAL, Me.AL_IPI_OLD, Me.CD_EX, Me.IM_FOTO, Me.X_CALCULA_METRO_CUBICO, Me.X_CALCULA_METRO_QUADRADO, Me.CD_TIPO, Me.DS_TIPO, Me.X_ATIVO_EXTENSO, Me.NR_INDICE_CALCULO_QUANTIDADE_PESO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.MultiSelect = False
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle35
        Me.dgv_Pesquisa.RowTemplate.Height = 16
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1263, 358)
        Me.dgv_Pesquisa.TabIndex = 103
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle36
        Me.CD_MATERIAL.FillWeight = 10.15228!
        Me.CD_MATERIAL.HeaderText = "Cód."
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        Me.CD_MATERIAL.ReadOnly = True
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identific."
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.ReadOnly = True
        Me.CD_IDENTIFICACAO.Visible = False
        Me.CD_IDENTIFICACAO.Width = 120
        '
        'CD_CODBARRA
        '
        Me.CD_CODBARRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CODBARRA.DataPropertyName = "CD_CODBARRA"
        Me.CD_CODBARRA.HeaderText = "Cód. Barras"
        Me.CD_CODBARRA.Name = "CD_CODBARRA"
        Me.CD_CODBARRA.ReadOnly = True
        Me.CD_CODBARRA.Visible = False
        Me.CD_CODBARRA.Width = 125
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL.FillWeight = 189.8477!
        Me.DS_MATERIAL.HeaderText = "Material"
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        Me.DS_MATERIAL.ReadOnly = True
        '
        'DS_MATERIAL_NF
        '
        Me.DS_MATERIAL_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_MATERIAL_NF.DataPropertyName = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.HeaderText = "Material NF"
        Me.DS_MATERIAL_NF.Name = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.ReadOnly = True
        Me.DS_MATERIAL_NF.Visible = False
        Me.DS_MATERIAL_NF.Width = 250
        '
        'DS_ABREVIATURA
        '
        Me.DS_ABREVIATURA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ABREVIATURA.DataPropertyName = "DS_ABREVIATURA"
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.Format = "d"
        DataGridViewCellStyle37.NullValue = Nothing
        Me.DS_ABREVIATURA.DefaultCellStyle = DataGridViewCellStyle37
        Me.DS_ABREVIATURA.HeaderText = "UND"
        Me.DS_ABREVIATURA.Name = "DS_ABREVIATURA"
        Me.DS_ABREVIATURA.ReadOnly = True
        Me.DS_ABREVIATURA.Width = 35
        '
        'DS_MARCA
        '
        Me.DS_MARCA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_MARCA.DataPropertyName = "DS_MARCA"
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle38.Format = "d"
        DataGridViewCellStyle38.NullValue = Nothing
        Me.DS_MARCA.DefaultCellStyle = DataGridViewCellStyle38
        Me.DS_MARCA.HeaderText = "Marca"
        Me.DS_MARCA.Name = "DS_MARCA"
        Me.DS_MARCA.ReadOnly = True
        Me.DS_MARCA.Visible = False
        Me.DS_MARCA.Width = 150
        '
        'NR_INDICE
        '
        Me.NR_INDICE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_INDICE.DataPropertyName = "NR_INDICE"
        Me.NR_INDICE.HeaderText = "Índice"
        Me.NR_INDICE.Name = "NR_INDICE"
        Me.NR_INDICE.ReadOnly = True
        Me.NR_INDICE.Visible = False
        Me.NR_INDICE.Width = 55
        '
        'NR_PESO_LIQUIDO
        '
        Me.NR_PESO_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PESO_LIQUIDO.DataPropertyName = "NR_PESO_LIQUIDO"
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_PESO_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle39
        Me.NR_PESO_LIQUIDO.HeaderText = "P. Liquido"
        Me.NR_PESO_LIQUIDO.Name = "NR_PESO_LIQUIDO"
        Me.NR_PESO_LIQUIDO.ReadOnly = True
        Me.NR_PESO_LIQUIDO.Visible = False
        Me.NR_PESO_LIQUIDO.Width = 90
        '
        'DS_LOCALIZACAO_ESTOQUE
        '
        Me.DS_LOCALIZACAO_ESTOQUE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOCALIZACAO_ESTOQUE.DataPropertyName = "DS_LOCALIZACAO_ESTOQUE"
        Me.DS_LOCALIZACAO_ESTOQUE.HeaderText = "Local Estoque"
        Me.DS_LOCALIZACAO_ESTOQUE.Name = "DS_LOCALIZACAO_ESTOQUE"
        Me.DS_LOCALIZACAO_ESTOQUE.ReadOnly = True
        Me.DS_LOCALIZACAO_ESTOQUE.Visible = False
        Me.DS_LOCALIZACAO_ESTOQUE.Width = 125
        '
        'NR_ESTOQUE_DISPONIVEL
        '
        Me.NR_ESTOQUE_DISPONIVEL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_DISPONIVEL.DataPropertyName = "NR_ESTOQUE_DISPONIVEL"
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_ESTOQUE_DISPONIVEL.DefaultCellStyle = DataGridViewCellStyle40
        Me.NR_ESTOQUE_DISPONIVEL.HeaderText = "Estoque"
        Me.NR_ESTOQUE_DISPONIVEL.Name = "NR_ESTOQUE_DISPONIVEL"
        Me.NR_ESTOQUE_DISPONIVEL.ReadOnly = True
        Me.NR_ESTOQUE_DISPONIVEL.Visible = False
        Me.NR_ESTOQUE_DISPONIVEL.Width = 111
        '
        'NR_ESTOQUE_MINIMO
        '
        Me.NR_ESTOQUE_MINIMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_MINIMO.DataPropertyName = "NR_ESTOQUE_MINIMO"
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle41.Format = "N2"
        DataGridViewCellStyle41.NullValue = Nothing
        Me.NR_ESTOQUE_MINIMO.DefaultCellStyle = DataGridViewCellStyle41
        Me.NR_ESTOQUE_MINIMO.HeaderText = "Estoque Mínimo"
        Me.NR_ESTOQUE_MINIMO.Name = "NR_ESTOQUE_MINIMO"
        Me.NR_ESTOQUE_MINIMO.ReadOnly = True
        Me.NR_ESTOQUE_MINIMO.Visible = False
        Me.NR_ESTOQUE_MINIMO.Width = 125
        '
        'VL_VENDA
        '
        Me.VL_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA.DataPropertyName = "VL_VENDA"
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle42.Format = "N2"
        DataGridViewCellStyle42.NullValue = Nothing
        Me.VL_VENDA.DefaultCellStyle = DataGridViewCellStyle42
        Me.VL_VENDA.HeaderText = "Valor Venda"
        Me.VL_VENDA.Name = "VL_VENDA"
        Me.VL_VENDA.ReadOnly = True
        Me.VL_VENDA.Width = 111
        '
        'NR_QUANTIDADE_VENDA
        '
        Me.NR_QUANTIDADE_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_VENDA.DataPropertyName = "NR_QUANTIDADE_VENDA"
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle43.Format = "N2"
        DataGridViewCellStyle43.NullValue = "0"
        Me.NR_QUANTIDADE_VENDA.DefaultCellStyle = DataGridViewCellStyle43
        Me.NR_QUANTIDADE_VENDA.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_VENDA.Name = "NR_QUANTIDADE_VENDA"
        '
        'DS_OBS_VENDA
        '
        Me.DS_OBS_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBS_VENDA.DataPropertyName = "DS_OBS_VENDA"
        Me.DS_OBS_VENDA.HeaderText = "Observações Item"
        Me.DS_OBS_VENDA.Name = "DS_OBS_VENDA"
        Me.DS_OBS_VENDA.Width = 250
        '
        'NR_PERCENTUAL_RED_ICMS
        '
        Me.NR_PERCENTUAL_RED_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PERCENTUAL_RED_ICMS.DataPropertyName = "NR_PERCENTUAL_RED_ICMS"
        Me.NR_PERCENTUAL_RED_ICMS.HeaderText = "% Red. Icms"
        Me.NR_PERCENTUAL_RED_ICMS.Name = "NR_PERCENTUAL_RED_ICMS"
        Me.NR_PERCENTUAL_RED_ICMS.ReadOnly = True
        Me.NR_PERCENTUAL_RED_ICMS.Visible = False
        Me.NR_PERCENTUAL_RED_ICMS.Width = 95
        '
        'NR_PERCENTUAL_COMISSAO
        '
        Me.NR_PERCENTUAL_COMISSAO.DataPropertyName = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.HeaderText = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.Name = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.ReadOnly = True
        Me.NR_PERCENTUAL_COMISSAO.Visible = False
        '
        'VL_CUSTO_MEDIO
        '
        Me.VL_CUSTO_MEDIO.DataPropertyName = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.HeaderText = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.Name = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.ReadOnly = True
        Me.VL_CUSTO_MEDIO.Visible = False
        '
        'VL_CUSTO_REPOSICAO
        '
        Me.VL_CUSTO_REPOSICAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_REPOSICAO.DataPropertyName = "VL_CUSTO_REPOSICAO"
        DataGridViewCellStyle44.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle44.Format = "N2"
        DataGridViewCellStyle44.NullValue = Nothing
        Me.VL_CUSTO_REPOSICAO.DefaultCellStyle = DataGridViewCellStyle44
        Me.VL_CUSTO_REPOSICAO.HeaderText = "VL_CUSTO_REPOSICAO"
        Me.VL_CUSTO_REPOSICAO.Name = "VL_CUSTO_REPOSICAO"
        Me.VL_CUSTO_REPOSICAO.ReadOnly = True
        Me.VL_CUSTO_REPOSICAO.Visible = False
        Me.VL_CUSTO_REPOSICAO.Width = 140
        '
        'NR_CERTIFICADO
        '
        Me.NR_CERTIFICADO.DataPropertyName = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.HeaderText = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.Name = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.ReadOnly = True
        Me.NR_CERTIFICADO.Visible = False
        '
        'DS_UF_CERTIFICADO
        '
        Me.DS_UF_CERTIFICADO.DataPropertyName = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.HeaderText = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.Name = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.ReadOnly = True
        Me.DS_UF_CERTIFICADO.Visible = False
        '
        'X_CONTROLADO
        '
        Me.X_CONTROLADO.DataPropertyName = "X_CONTROLADO"
        Me.X_CONTROLADO.HeaderText = "X_CONTROLADO"
        Me.X_CONTROLADO.Name = "X_CONTROLADO"
        Me.X_CONTROLADO.ReadOnly = True
        Me.X_CONTROLADO.Visible = False
        '
        'DS_OBSNF
        '
        Me.DS_OBSNF.DataPropertyName = "DS_OBSNF"
        Me.DS_OBSNF.HeaderText = "DS_OBSNF"
        Me.DS_OBSNF.Name = "DS_OBSNF"
        Me.DS_OBSNF.ReadOnly = True
        Me.DS_OBSNF.Visible = False
        '
        'NR_PESO_BRUTO
        '
        Me.NR_PESO_BRUTO.DataPropertyName = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.HeaderText = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.Name = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.ReadOnly = True
        Me.NR_PESO_BRUTO.Visible = False
        '
        'VL_VENDA_DOIS
        '
        Me.VL_VENDA_DOIS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA_DOIS.DataPropertyName = "VL_VENDA_DOIS"
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle45.Format = "N2"
        DataGridViewCellStyle45.NullValue = Nothing
        Me.VL_VENDA_DOIS.DefaultCellStyle = DataGridViewCellStyle45
        Me.VL_VENDA_DOIS.HeaderText = "Vl. Venda Dois"
        Me.VL_VENDA_DOIS.Name = "VL_VENDA_DOIS"
        Me.VL_VENDA_DOIS.ReadOnly = True
        Me.VL_VENDA_DOIS.Visible = False
        Me.VL_VENDA_DOIS.Width = 125
        '
        'VL_CUSTO_GERENCIAL
        '
        Me.VL_CUSTO_GERENCIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_GERENCIAL.DataPropertyName = "VL_CUSTO_GERENCIAL"
        DataGridViewCellStyle46.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle46.Format = "N2"
        DataGridViewCellStyle46.NullValue = Nothing
        Me.VL_CUSTO_GERENCIAL.DefaultCellStyle = DataGridViewCellStyle46
        Me.VL_CUSTO_GERENCIAL.HeaderText = "Vl. Custo Gerencial"
        Me.VL_CUSTO_GERENCIAL.Name = "VL_CUSTO_GERENCIAL"
        Me.VL_CUSTO_GERENCIAL.ReadOnly = True
        Me.VL_CUSTO_GERENCIAL.Visible = False
        Me.VL_CUSTO_GERENCIAL.Width = 135
        '
        'AL_ICMS_DENTRO_UF
        '
        Me.AL_ICMS_DENTRO_UF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AL_ICMS_DENTRO_UF.DataPropertyName = "AL_ICMS_DENTRO_UF"
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.AL_ICMS_DENTRO_UF.DefaultCellStyle = DataGridViewCellStyle47
        Me.AL_ICMS_DENTRO_UF.HeaderText = "% Icms"
        Me.AL_ICMS_DENTRO_UF.Name = "AL_ICMS_DENTRO_UF"
        Me.AL_ICMS_DENTRO_UF.ReadOnly = True
        Me.AL_ICMS_DENTRO_UF.Visible = False
        Me.AL_ICMS_DENTRO_UF.Width = 80
        '
        'NR_MARGEM_SITUACAO_TRIBUTARIA
        '
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.DataPropertyName = "NR_MARGEM_SITUACAO_TRIBUTARIA"
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.DefaultCellStyle = DataGridViewCellStyle48
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.HeaderText = "% ST"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.Name = "NR_MARGEM_SITUACAO_TRIBUTARIA"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.ReadOnly = True
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.Visible = False
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.Width = 70
        '
        'NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES
        '
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.DataPropertyName = "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.HeaderText = "% ST Simples"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.Name = "NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.ReadOnly = True
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.Visible = False
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA_SIMPLES.Width = 110
        '
        'AL_IPI
        '
        Me.AL_IPI.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AL_IPI.DataPropertyName = "AL_IPI"
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.AL_IPI.DefaultCellStyle = DataGridViewCellStyle49
        Me.AL_IPI.HeaderText = "% Ipi"
        Me.AL_IPI.Name = "AL_IPI"
        Me.AL_IPI.ReadOnly = True
        Me.AL_IPI.Visible = False
        Me.AL_IPI.Width = 70
        '
        'X_AGROTOXICO
        '
        Me.X_AGROTOXICO.DataPropertyName = "X_AGROTOXICO"
        Me.X_AGROTOXICO.HeaderText = "X_AGROTOXICO"
        Me.X_AGROTOXICO.Name = "X_AGROTOXICO"
        Me.X_AGROTOXICO.ReadOnly = True
        Me.X_AGROTOXICO.Visible = False
        '
        'VL_MINIMO_VENDA
        '
        Me.VL_MINIMO_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_MINIMO_VENDA.DataPropertyName = "VL_MINIMO_VENDA"
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_MINIMO_VENDA.DefaultCellStyle = DataGridViewCellStyle50
        Me.VL_MINIMO_VENDA.HeaderText = "Vl. Mín. Venda"
        Me.VL_MINIMO_VENDA.Name = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.ReadOnly = True
        Me.VL_MINIMO_VENDA.Visible = False
        Me.VL_MINIMO_VENDA.Width = 110
        '
        'CD_NCM
        '
        Me.CD_NCM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_NCM.DataPropertyName = "CD_NCM"
        Me.CD_NCM.HeaderText = "NCM"
        Me.CD_NCM.Name = "CD_NCM"
        Me.CD_NCM.ReadOnly = True
        Me.CD_NCM.Visible = False
        Me.CD_NCM.Width = 75
        '
        'VL_CUSTO_REPOSICAO_MATERIAL
        '
        Me.VL_CUSTO_REPOSICAO_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_REPOSICAO_MATERIAL.DataPropertyName = "VL_CUSTO_REPOSICAO"
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle51.Format = "N2"
        DataGridViewCellStyle51.NullValue = Nothing
        Me.VL_CUSTO_REPOSICAO_MATERIAL.DefaultCellStyle = DataGridViewCellStyle51
        Me.VL_CUSTO_REPOSICAO_MATERIAL.HeaderText = "Vl. Custo Reposição"
        Me.VL_CUSTO_REPOSICAO_MATERIAL.Name = "VL_CUSTO_REPOSICAO_MATERIAL"
        Me.VL_CUSTO_REPOSICAO_MATERIAL.ReadOnly = True
        Me.VL_CUSTO_REPOSICAO_MATERIAL.Visible = False
        Me.VL_CUSTO_REPOSICAO_MATERIAL.Width = 140
        '
        'VL_VENDA_DOIS_MATERIAL
        '
        Me.VL_VENDA_DOIS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA_DOIS_MATERIAL.DataPropertyName = "VL_VENDA_DOIS"
        DataGridViewCellStyle52.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle52.Format = "N2"
        DataGridViewCellStyle52.NullValue = Nothing
        Me.VL_VENDA_DOIS_MATERIAL.DefaultCellStyle = DataGridViewCellStyle52
        Me.VL_VENDA_DOIS_MATERIAL.HeaderText = "Vl. Venda Dois"
        Me.VL_VENDA_DOIS_MATERIAL.Name = "VL_VENDA_DOIS_MATERIAL"
        Me.VL_VENDA_DOIS_MATERIAL.ReadOnly = True
        Me.VL_VENDA_DOIS_MATERIAL.Visible = False
        Me.VL_VENDA_DOIS_MATERIAL.Width = 110
        '
        'CD_LOCALIZACAO_ESTOQUE_CADASTRO
        '
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.DataPropertyName = "CD_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.HeaderText = "Cód."
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.Name = "CD_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.ReadOnly = True
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.Visible = False
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.Width = 40
        '
        'DS_LOCALIZACAO_ESTOQUE_CADASTRO
        '
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.DataPropertyName = "DS_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.HeaderText = "Loc. Estoq."
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.Name = "DS_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.ReadOnly = True
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.Visible = False
        '
        'X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO
        '
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.DataPropertyName = "X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO"
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.HeaderText = "Obs. Renasem"
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.Name = "X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO"
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.ReadOnly = True
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.Visible = False
        Me.X_EXIBIR_OBSERVACAO_RENASEM_EXTENSO.Width = 115
        '
        'CD_SUBGRUPO
        '
        Me.CD_SUBGRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SUBGRUPO.DataPropertyName = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.HeaderText = "Cód."
        Me.CD_SUBGRUPO.Name = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.ReadOnly = True
        Me.CD_SUBGRUPO.Visible = False
        Me.CD_SUBGRUPO.Width = 40
        '
        'DS_SUBGRUPO
        '
        Me.DS_SUBGRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SUBGRUPO.DataPropertyName = "DS_SUBGRUPO"
        Me.DS_SUBGRUPO.HeaderText = "SubGrupo"
        Me.DS_SUBGRUPO.Name = "DS_SUBGRUPO"
        Me.DS_SUBGRUPO.ReadOnly = True
        Me.DS_SUBGRUPO.Visible = False
        '
        'CD_TIPO_ITEM
        '
        Me.CD_TIPO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_TIPO_ITEM.DataPropertyName = "CD_TIPO_ITEM"
        DataGridViewCellStyle53.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_TIPO_ITEM.DefaultCellStyle = DataGridViewCellStyle53
        Me.CD_TIPO_ITEM.HeaderText = "Tipo Item"
        Me.CD_TIPO_ITEM.Name = "CD_TIPO_ITEM"
        Me.CD_TIPO_ITEM.ReadOnly = True
        Me.CD_TIPO_ITEM.Visible = False
        Me.CD_TIPO_ITEM.Width = 85
        '
        'DS_OBS
        '
        Me.DS_OBS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBS.DataPropertyName = "DS_OBS"
        Me.DS_OBS.HeaderText = "Observações"
        Me.DS_OBS.Name = "DS_OBS"
        Me.DS_OBS.ReadOnly = True
        Me.DS_OBS.Visible = False
        Me.DS_OBS.Width = 250
        '
        'CD_INTELIGENTE
        '
        Me.CD_INTELIGENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_INTELIGENTE.DataPropertyName = "CD_INTELIGENTE"
        Me.CD_INTELIGENTE.HeaderText = "Cód. Inteligente"
        Me.CD_INTELIGENTE.Name = "CD_INTELIGENTE"
        Me.CD_INTELIGENTE.ReadOnly = True
        Me.CD_INTELIGENTE.Visible = False
        Me.CD_INTELIGENTE.Width = 120
        '
        'VL_CUSTO_FINAL
        '
        Me.VL_CUSTO_FINAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_FINAL.DataPropertyName = "VL_CUSTO_FINAL"
        DataGridViewCellStyle54.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_CUSTO_FINAL.DefaultCellStyle = DataGridViewCellStyle54
        Me.VL_CUSTO_FINAL.HeaderText = "Vl. Custo Final"
        Me.VL_CUSTO_FINAL.Name = "VL_CUSTO_FINAL"
        Me.VL_CUSTO_FINAL.ReadOnly = True
        Me.VL_CUSTO_FINAL.Visible = False
        Me.VL_CUSTO_FINAL.Width = 115
        '
        'AL_IPI_OLD
        '
        Me.AL_IPI_OLD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AL_IPI_OLD.DataPropertyName = "AL_IPI"
        Me.AL_IPI_OLD.HeaderText = "AL_IPI OLD"
        Me.AL_IPI_OLD.Name = "AL_IPI_OLD"
        Me.AL_IPI_OLD.ReadOnly = True
        Me.AL_IPI_OLD.Visible = False
        Me.AL_IPI_OLD.Width = 70
        '
        'CD_EX
        '
        Me.CD_EX.DataPropertyName = "CD_EX"
        Me.CD_EX.HeaderText = "CD_EX"
        Me.CD_EX.Name = "CD_EX"
        Me.CD_EX.ReadOnly = True
        Me.CD_EX.Visible = False
        '
        'IM_FOTO
        '
        Me.IM_FOTO.DataPropertyName = "IM_FOTO"
        Me.IM_FOTO.HeaderText = "IM_FOTO"
        Me.IM_FOTO.Name = "IM_FOTO"
        Me.IM_FOTO.ReadOnly = True
        Me.IM_FOTO.Visible = False
        '
        'X_CALCULA_METRO_CUBICO
        '
        Me.X_CALCULA_METRO_CUBICO.DataPropertyName = "X_CALCULA_METRO_CUBICO"
        Me.X_CALCULA_METRO_CUBICO.HeaderText = "X_CALCULA_METRO_CUBICO"
        Me.X_CALCULA_METRO_CUBICO.Name = "X_CALCULA_METRO_CUBICO"
        Me.X_CALCULA_METRO_CUBICO.ReadOnly = True
        Me.X_CALCULA_METRO_CUBICO.Visible = False
        '
        'X_CALCULA_METRO_QUADRADO
        '
        Me.X_CALCULA_METRO_QUADRADO.DataPropertyName = "X_CALCULA_METRO_QUADRADO"
        Me.X_CALCULA_METRO_QUADRADO.HeaderText = "X_CALCULA_METRO_QUADRADO"
        Me.X_CALCULA_METRO_QUADRADO.Name = "X_CALCULA_METRO_QUADRADO"
        Me.X_CALCULA_METRO_QUADRADO.ReadOnly = True
        Me.X_CALCULA_METRO_QUADRADO.Visible = False
        '
        'CD_TIPO
        '
        Me.CD_TIPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_TIPO.DataPropertyName = "CD_TIPO"
        DataGridViewCellStyle55.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_TIPO.DefaultCellStyle = DataGridViewCellStyle55
        Me.CD_TIPO.HeaderText = "Cód."
        Me.CD_TIPO.Name = "CD_TIPO"
        Me.CD_TIPO.ReadOnly = True
        Me.CD_TIPO.Visible = False
        Me.CD_TIPO.Width = 40
        '
        'DS_TIPO
        '
        Me.DS_TIPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_TIPO.DataPropertyName = "DS_TIPO"
        Me.DS_TIPO.HeaderText = "Tipo Produto"
        Me.DS_TIPO.Name = "DS_TIPO"
        Me.DS_TIPO.ReadOnly = True
        Me.DS_TIPO.Visible = False
        Me.DS_TIPO.Width = 110
        '
        'X_ATIVO_EXTENSO
        '
        Me.X_ATIVO_EXTENSO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_ATIVO_EXTENSO.DataPropertyName = "X_ATIVO_EXTENSO"
        DataGridViewCellStyle56.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.X_ATIVO_EXTENSO.DefaultCellStyle = DataGridViewCellStyle56
        Me.X_ATIVO_EXTENSO.HeaderText = "Ativo"
        Me.X_ATIVO_EXTENSO.Name = "X_ATIVO_EXTENSO"
        Me.X_ATIVO_EXTENSO.ReadOnly = True
        Me.X_ATIVO_EXTENSO.Visible = False
        Me.X_ATIVO_EXTENSO.Width = 60
        '
        'NR_INDICE_CALCULO_QUANTIDADE_PESO
        '
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.DataPropertyName = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.HeaderText = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.Name = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.Visible = False
        '
        'frm_PesqMateriais_Gravar_Itens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1263, 671)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.pnl_Estoque)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frm_PesqMateriais_Gravar_Itens"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa Materiais"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.sta_Info.ResumeLayout(False)
        Me.sta_Info.PerformLayout()
        Me.pnl_Estoque.ResumeLayout(False)
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_Estoque_Filial.ResumeLayout(False)
        CType(Me.dgv_Estoque, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Estoque_Totais, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Tabela_Preco.ResumeLayout(False)
        CType(Me.dgv_Tabela_Preco, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
