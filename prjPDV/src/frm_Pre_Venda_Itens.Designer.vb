Partial Class frm_Pre_Venda_Itens
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Pre_Venda_Itens))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Excluir_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Pedido = New System.Windows.Forms.TextBox()
        Me.lbl_Fornecedor = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Fornecedor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbl_PrAcrescimo_Cascata = New System.Windows.Forms.Label()
        Me.lab_PrAcrescimo = New System.Windows.Forms.Label()
        Me.txt_PrAcrescimo = New System.Windows.Forms.TextBox()
        Me.lab_VlAcrescimo = New System.Windows.Forms.Label()
        Me.txt_VlAcrescimo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_PrDesconto_Cascata = New System.Windows.Forms.Label()
        Me.btn_TabelaPreco = New System.Windows.Forms.Button()
        Me.lbl_Tabela_Preco_Nome = New System.Windows.Forms.Label()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lab_PrDesconto = New System.Windows.Forms.Label()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.lab_VlDesconto = New System.Windows.Forms.Label()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.lab_Motivo_VlUnitario = New System.Windows.Forms.Label()
        Me.txt_Motivo_VlUnitario = New System.Windows.Forms.TextBox()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_VlUnitario = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.btn_Produto = New System.Windows.Forms.Button()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pic_Produto = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Acrescimo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Desconto = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Produtos = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_TotalQuantidade = New System.Windows.Forms.TextBox()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_PRODUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PRODUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ACRESCIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cancelado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        CType(Me.pic_Produto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Imprimir, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.Loading, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1218, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Editar
        '
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Excluir
        '
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Excluir_Item})
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Excluir_Item
        '
        Me.btn_Excluir_Item.Name = "btn_Excluir_Item"
        Me.btn_Excluir_Item.Size = New System.Drawing.Size(120, 22)
        Me.btn_Excluir_Item.Text = "Cancelar"
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Imprimir.Visible = False
        '
        'btn_Salvar
        '
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        '
        'separador3
        '
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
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
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'Loading
        '
        Me.Loading.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Loading.LoadingCircleControl.AccessibleName = "Loading"
        Me.Loading.LoadingCircleControl.Active = False
        Me.Loading.LoadingCircleControl.Color = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Loading.LoadingCircleControl.InnerCircleRadius = 8
        Me.Loading.LoadingCircleControl.Location = New System.Drawing.Point(0, 0)
        Me.Loading.LoadingCircleControl.Name = "Loading"
        Me.Loading.LoadingCircleControl.NumberSpoke = 24
        Me.Loading.LoadingCircleControl.OuterCircleRadius = 9
        Me.Loading.LoadingCircleControl.RotationSpeed = 100
        Me.Loading.LoadingCircleControl.Size = New System.Drawing.Size(26, 22)
        Me.Loading.LoadingCircleControl.SpokeThickness = 4
        Me.Loading.LoadingCircleControl.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.IE7
        Me.Loading.LoadingCircleControl.TabIndex = 1
        Me.Loading.LoadingCircleControl.Text = "Aguarde Carregando..."
        Me.Loading.LoadingCircleControl.Visible = False
        Me.Loading.Name = "Loading"
        Me.Loading.Size = New System.Drawing.Size(26, 22)
        Me.Loading.Text = "Aguarde Carregando..."
        Me.Loading.Visible = False
        '
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        Me.btn_Historico_Alteracoes.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Pedido)
        Me.GroupBox1.Controls.Add(Me.lbl_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1218, 46)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(195, 19)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 68
        Me.lbl_ID.Text = "00000"
        '
        'ed_Pedido
        '
        Me.ed_Pedido.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Pedido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Pedido.Location = New System.Drawing.Point(128, 15)
        Me.ed_Pedido.Name = "ed_Pedido"
        Me.ed_Pedido.Size = New System.Drawing.Size(60, 21)
        Me.ed_Pedido.TabIndex = 67
        Me.ed_Pedido.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Fornecedor
        '
        Me.lbl_Fornecedor.AutoSize = True
        Me.lbl_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Fornecedor.Location = New System.Drawing.Point(404, 19)
        Me.lbl_Fornecedor.Name = "lbl_Fornecedor"
        Me.lbl_Fornecedor.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Fornecedor.TabIndex = 55
        Me.lbl_Fornecedor.Text = "CLIENTE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(285, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Cliente"
        '
        'ed_Fornecedor
        '
        Me.ed_Fornecedor.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Fornecedor.Location = New System.Drawing.Point(337, 15)
        Me.ed_Fornecedor.Name = "ed_Fornecedor"
        Me.ed_Fornecedor.Size = New System.Drawing.Size(60, 21)
        Me.ed_Fornecedor.TabIndex = 45
        Me.ed_Fornecedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(36, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbl_PrAcrescimo_Cascata)
        Me.GroupBox2.Controls.Add(Me.lab_PrAcrescimo)
        Me.GroupBox2.Controls.Add(Me.txt_PrAcrescimo)
        Me.GroupBox2.Controls.Add(Me.lab_VlAcrescimo)
        Me.GroupBox2.Controls.Add(Me.txt_VlAcrescimo)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.lbl_PrDesconto_Cascata)
        Me.GroupBox2.Controls.Add(Me.btn_TabelaPreco)
        Me.GroupBox2.Controls.Add(Me.lbl_Tabela_Preco_Nome)
        Me.GroupBox2.Controls.Add(Me.lbl_Tabela_Preco)
        Me.GroupBox2.Controls.Add(Me.stb_Usuarios)
        Me.GroupBox2.Controls.Add(Me.lab_PrDesconto)
        Me.GroupBox2.Controls.Add(Me.txt_PrDesconto)
        Me.GroupBox2.Controls.Add(Me.lab_VlDesconto)
        Me.GroupBox2.Controls.Add(Me.txt_VlDesconto)
        Me.GroupBox2.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.GroupBox2.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.GroupBox2.Controls.Add(Me.lbl_Unidade)
        Me.GroupBox2.Controls.Add(Me.ed_VlTotal)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txt_VlUnitario)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txt_NrQuantidade)
        Me.GroupBox2.Controls.Add(Me.lbl_Produto)
        Me.GroupBox2.Controls.Add(Me.btn_Produto)
        Me.GroupBox2.Controls.Add(Me.txt_Produto)
        Me.GroupBox2.Controls.Add(Me.ed_Item)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.pic_Produto)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1218, 341)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lançamento dos Itens "
        '
        'lbl_PrAcrescimo_Cascata
        '
        Me.lbl_PrAcrescimo_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrAcrescimo_Cascata.Location = New System.Drawing.Point(219, 241)
        Me.lbl_PrAcrescimo_Cascata.Name = "lbl_PrAcrescimo_Cascata"
        Me.lbl_PrAcrescimo_Cascata.Size = New System.Drawing.Size(80, 13)
        Me.lbl_PrAcrescimo_Cascata.TabIndex = 266
        Me.lbl_PrAcrescimo_Cascata.Text = "0,00"
        '
        'lab_PrAcrescimo
        '
        Me.lab_PrAcrescimo.AutoSize = True
        Me.lab_PrAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrAcrescimo.Location = New System.Drawing.Point(46, 242)
        Me.lab_PrAcrescimo.Name = "lab_PrAcrescimo"
        Me.lab_PrAcrescimo.Size = New System.Drawing.Size(69, 13)
        Me.lab_PrAcrescimo.TabIndex = 265
        Me.lab_PrAcrescimo.Text = "% Acréscimo"
        '
        'txt_PrAcrescimo
        '
        Me.txt_PrAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrAcrescimo.Location = New System.Drawing.Point(128, 238)
        Me.txt_PrAcrescimo.Name = "txt_PrAcrescimo"
        Me.txt_PrAcrescimo.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrAcrescimo.TabIndex = 17
        Me.txt_PrAcrescimo.Text = "0,00"
        Me.txt_PrAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlAcrescimo
        '
        Me.lab_VlAcrescimo.AutoSize = True
        Me.lab_VlAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlAcrescimo.Location = New System.Drawing.Point(33, 218)
        Me.lab_VlAcrescimo.Name = "lab_VlAcrescimo"
        Me.lab_VlAcrescimo.Size = New System.Drawing.Size(82, 13)
        Me.lab_VlAcrescimo.TabIndex = 264
        Me.lab_VlAcrescimo.Text = "Valor Acréscimo"
        '
        'txt_VlAcrescimo
        '
        Me.txt_VlAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlAcrescimo.Location = New System.Drawing.Point(128, 214)
        Me.txt_VlAcrescimo.Name = "txt_VlAcrescimo"
        Me.txt_VlAcrescimo.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlAcrescimo.TabIndex = 16
        Me.txt_VlAcrescimo.Text = "0,00"
        Me.txt_VlAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(61, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 261
        Me.Label2.Text = "Produto"
        '
        'lbl_PrDesconto_Cascata
        '
        Me.lbl_PrDesconto_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata.Location = New System.Drawing.Point(220, 193)
        Me.lbl_PrDesconto_Cascata.Name = "lbl_PrDesconto_Cascata"
        Me.lbl_PrDesconto_Cascata.Size = New System.Drawing.Size(80, 13)
        Me.lbl_PrDesconto_Cascata.TabIndex = 260
        Me.lbl_PrDesconto_Cascata.Text = "0,00"
        '
        'btn_TabelaPreco
        '
        Me.btn_TabelaPreco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaPreco.Location = New System.Drawing.Point(215, 117)
        Me.btn_TabelaPreco.Name = "btn_TabelaPreco"
        Me.btn_TabelaPreco.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaPreco.TabIndex = 8
        Me.btn_TabelaPreco.Text = "..."
        Me.btn_TabelaPreco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaPreco.UseVisualStyleBackColor = True
        '
        'lbl_Tabela_Preco_Nome
        '
        Me.lbl_Tabela_Preco_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco_Nome.Location = New System.Drawing.Point(215, 146)
        Me.lbl_Tabela_Preco_Nome.Name = "lbl_Tabela_Preco_Nome"
        Me.lbl_Tabela_Preco_Nome.Size = New System.Drawing.Size(421, 13)
        Me.lbl_Tabela_Preco_Nome.TabIndex = 12
        Me.lbl_Tabela_Preco_Nome.Text = "TABELA PRECO"
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(642, 146)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Tabela_Preco.TabIndex = 13
        Me.lbl_Tabela_Preco.Text = "CODIGO TABELA PRECO"
        Me.lbl_Tabela_Preco.Visible = False
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(3, 17)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(716, 22)
        Me.stb_Usuarios.TabIndex = 0
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'ed_DtCadastro
        '
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Size = New System.Drawing.Size(93, 17)
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        '
        'lbl_DtCadastro
        '
        Me.lbl_DtCadastro.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lbl_DtCadastro.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.lbl_DtCadastro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtCadastro.Name = "lbl_DtCadastro"
        Me.lbl_DtCadastro.Size = New System.Drawing.Size(130, 17)
        Me.lbl_DtCadastro.Text = "99/99/9999 00:00:00"
        Me.lbl_DtCadastro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ed_Usuario_Cadastro
        '
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Cadastro.Text = " por "
        '
        'lbl_Usuario
        '
        Me.lbl_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Usuario.Name = "lbl_Usuario"
        Me.lbl_Usuario.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuario.Text = "Usuário Cadastrou"
        '
        'ed_DtAtualizacao
        '
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Size = New System.Drawing.Size(92, 17)
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        '
        'lbl_DtAtualizacao
        '
        Me.lbl_DtAtualizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtAtualizacao.Name = "lbl_DtAtualizacao"
        Me.lbl_DtAtualizacao.Size = New System.Drawing.Size(140, 17)
        Me.lbl_DtAtualizacao.Text = "99/99/9999 00:00:0000"
        '
        'ed_Usuario_Atualizou
        '
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Atualizou.Text = " por "
        '
        'lbl_UsuarioAt
        '
        Me.lbl_UsuarioAt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAt.Name = "lbl_UsuarioAt"
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 13)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'lab_PrDesconto
        '
        Me.lab_PrDesconto.AutoSize = True
        Me.lab_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrDesconto.Location = New System.Drawing.Point(47, 194)
        Me.lab_PrDesconto.Name = "lab_PrDesconto"
        Me.lab_PrDesconto.Size = New System.Drawing.Size(66, 13)
        Me.lab_PrDesconto.TabIndex = 115
        Me.lab_PrDesconto.Text = "% Desconto"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(128, 190)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 15
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlDesconto
        '
        Me.lab_VlDesconto.AutoSize = True
        Me.lab_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlDesconto.Location = New System.Drawing.Point(34, 170)
        Me.lab_VlDesconto.Name = "lab_VlDesconto"
        Me.lab_VlDesconto.Size = New System.Drawing.Size(79, 13)
        Me.lab_VlDesconto.TabIndex = 113
        Me.lab_VlDesconto.Text = "Valor Desconto"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(128, 166)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 14
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(243, 122)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(49, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 9
        Me.lab_Motivo_VlUnitario.Text = "Motivo "
        Me.lab_Motivo_VlUnitario.Visible = False
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(298, 118)
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(413, 21)
        Me.txt_Motivo_VlUnitario.TabIndex = 10
        Me.txt_Motivo_VlUnitario.Visible = False
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(215, 98)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 6
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(128, 142)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal.TabIndex = 11
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(30, 146)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Vl. Total Item"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(45, 122)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Vl. Unitário"
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.Location = New System.Drawing.Point(128, 118)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario.TabIndex = 7
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(41, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Quantidade"
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(128, 94)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 5
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Produto
        '
        Me.lbl_Produto.AutoSize = True
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.Location = New System.Drawing.Point(215, 74)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(61, 13)
        Me.lbl_Produto.TabIndex = 4
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(188, 69)
        Me.btn_Produto.Name = "btn_Produto"
        Me.btn_Produto.Size = New System.Drawing.Size(25, 23)
        Me.btn_Produto.TabIndex = 3
        Me.btn_Produto.Text = "..."
        Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Produto.UseVisualStyleBackColor = True
        '
        'txt_Produto
        '
        Me.txt_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(128, 70)
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
        Me.txt_Produto.TabIndex = 2
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(128, 46)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 1
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(78, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Item"
        '
        'pic_Produto
        '
        Me.pic_Produto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pic_Produto.Dock = System.Windows.Forms.DockStyle.Right
        Me.pic_Produto.Location = New System.Drawing.Point(719, 17)
        Me.pic_Produto.Name = "pic_Produto"
        Me.pic_Produto.Size = New System.Drawing.Size(496, 321)
        Me.pic_Produto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pic_Produto.TabIndex = 219
        Me.pic_Produto.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Acrescimo)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Desconto)
        Me.GroupBox3.Controls.Add(Me.StatusStrip1)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Produtos)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.ed_TotalQuantidade)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 788)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1218, 90)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Valores Totais Itens"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(213, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 13)
        Me.Label6.TabIndex = 87
        Me.Label6.Text = "VL. Acrescimo"
        '
        'ed_TotalVl_Acrescimo
        '
        Me.ed_TotalVl_Acrescimo.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Acrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Acrescimo.Location = New System.Drawing.Point(197, 34)
        Me.ed_TotalVl_Acrescimo.Name = "ed_TotalVl_Acrescimo"
        Me.ed_TotalVl_Acrescimo.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Acrescimo.TabIndex = 86
        Me.ed_TotalVl_Acrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(118, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "VL. Desconto"
        '
        'ed_TotalVl_Desconto
        '
        Me.ed_TotalVl_Desconto.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Desconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Desconto.Location = New System.Drawing.Point(102, 34)
        Me.ed_TotalVl_Desconto.Name = "ed_TotalVl_Desconto"
        Me.ed_TotalVl_Desconto.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Desconto.TabIndex = 84
        Me.ed_TotalVl_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 65)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1212, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(500, 17)
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(308, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(68, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "VL. Produtos"
        '
        'ed_TotalVl_Produtos
        '
        Me.ed_TotalVl_Produtos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Produtos.Location = New System.Drawing.Point(290, 34)
        Me.ed_TotalVl_Produtos.Name = "ed_TotalVl_Produtos"
        Me.ed_TotalVl_Produtos.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Produtos.TabIndex = 1
        Me.ed_TotalVl_Produtos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(30, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 70
        Me.Label18.Text = "Quantidade"
        '
        'ed_TotalQuantidade
        '
        Me.ed_TotalQuantidade.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalQuantidade.Location = New System.Drawing.Point(7, 34)
        Me.ed_TotalQuantidade.Name = "ed_TotalQuantidade"
        Me.ed_TotalQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalQuantidade.TabIndex = 0
        Me.ed_TotalQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_PRODUTO, Me.DS_PRODUTO, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_DESCONTO, Me.VL_ACRESCIMO, Me.VL_TOTAL, Me.CD_ID, Me.Cancelado})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 412)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(1218, 376)
        Me.dgv_Detalhamento.TabIndex = 3
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle9
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_PRODUTO
        '
        Me.CD_PRODUTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PRODUTO.DataPropertyName = "CD_PRODUTO"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_PRODUTO.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_PRODUTO.HeaderText = "Cód."
        Me.CD_PRODUTO.Name = "CD_PRODUTO"
        Me.CD_PRODUTO.Width = 40
        '
        'DS_PRODUTO
        '
        Me.DS_PRODUTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PRODUTO.DataPropertyName = "DS_PRODUTO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.Format = "d"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.DS_PRODUTO.DefaultCellStyle = DataGridViewCellStyle3
        Me.DS_PRODUTO.FillWeight = 129.813!
        Me.DS_PRODUTO.HeaderText = "Produto"
        Me.DS_PRODUTO.Name = "DS_PRODUTO"
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_QUANTIDADE.FillWeight = 77.7769!
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle5
        Me.VL_UNITARIO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        Me.VL_DESCONTO.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.Width = 92
        '
        'VL_ACRESCIMO
        '
        Me.VL_ACRESCIMO.DataPropertyName = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.HeaderText = "Vl. Acréscimo"
        Me.VL_ACRESCIMO.Name = "VL_ACRESCIMO"
        Me.VL_ACRESCIMO.Width = 95
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle6
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 63
        '
        'Cancelado
        '
        Me.Cancelado.DataPropertyName = "Cancelado"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Cancelado.DefaultCellStyle = DataGridViewCellStyle7
        Me.Cancelado.HeaderText = "Cancelado"
        Me.Cancelado.Name = "Cancelado"
        Me.Cancelado.Width = 82
        '
        'frm_Pre_Venda_Itens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1218, 878)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Pre_Venda_Itens"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Lançamento Itens de Pré-Venda"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        CType(Me.pic_Produto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
