Partial Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    'Nota: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Ordem_Servico_Servicos))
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
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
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
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Detalhamento_Informacao_Adicional = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Serie = New System.Windows.Forms.ToolStripButton()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lab_FrPagto = New System.Windows.Forms.Label()
        Me.lab_DtEmissao = New System.Windows.Forms.Label()
        Me.lab_Tipo_Atendimento = New System.Windows.Forms.Label()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Pedido = New System.Windows.Forms.TextBox()
        Me.lbl_Fornecedor = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Fornecedor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Hora_Inicio = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_HrFim = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_PrComissao = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lbl_Tecnico = New System.Windows.Forms.Label()
        Me.btn_Tecnico = New System.Windows.Forms.Button()
        Me.txt_Tecnico = New System.Windows.Forms.TextBox()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_VlUnitario = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lbl_Servico = New System.Windows.Forms.Label()
        Me.btn_Servico = New System.Windows.Forms.Button()
        Me.txt_Servico = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Produtos = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_TotalQuantidade = New System.Windows.Forms.TextBox()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.txt_Departamento = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btn_Departamento = New System.Windows.Forms.Button()
        Me.lbl_Departamento = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.txt_SubDepartamento = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btn_SubDepartamento = New System.Windows.Forms.Button()
        Me.lbl_SubDepartamento = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.txt_Horimetro_Final = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.txt_Horimetro_Inicial = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.txt_Hora_Fim_Tarde = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_Hora_Inicio_Tarde = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.txt_Hora_Fim_Manha = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.txt_Hora_Inicio_Manha = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.txt_Dt_Servico = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.pnl_Vl_Total_Item_Moeda = New System.Windows.Forms.Panel()
        Me.ed_Vl_Total_Item_Moeda = New System.Windows.Forms.TextBox()
        Me.Label_Vl_Total_Item_Moeda = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.lbl_Tabela_Preco_Nome = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lab_Motivo_VlUnitario = New System.Windows.Forms.Label()
        Me.txt_Motivo_VlUnitario = New System.Windows.Forms.TextBox()
        Me.btn_TabelaPreco = New System.Windows.Forms.Button()
        Me.pnl_Vl_Unitario_Moeda = New System.Windows.Forms.Panel()
        Me.txt_Vl_Unitario_Moeda = New System.Windows.Forms.TextBox()
        Me.Label_Vl_Unitario_Moeda = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SERVICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_TECNICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_TECNICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_DEPARTAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SUBDEPARTAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_MOEDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_MOEDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cancelado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.pnl_Vl_Total_Item_Moeda.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnl_Vl_Unitario_Moeda.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Imprimir, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Detalhamento, Me.btn_Serie, Me.Loading, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1119, 25)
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
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Excluir.Text = "Cancelar Item"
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
        'btn_Detalhamento
        '
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Detalhamento_Informacao_Adicional})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Detalhamento_Informacao_Adicional
        '
        Me.btn_Detalhamento_Informacao_Adicional.Name = "btn_Detalhamento_Informacao_Adicional"
        Me.btn_Detalhamento_Informacao_Adicional.Size = New System.Drawing.Size(198, 22)
        Me.btn_Detalhamento_Informacao_Adicional.Text = "Informações Adicionais"
        '
        'btn_Serie
        '
        Me.btn_Serie.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Serie.Image = CType(resources.GetObject("btn_Serie.Image"), System.Drawing.Image)
        Me.btn_Serie.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Serie.Name = "btn_Serie"
        Me.btn_Serie.Size = New System.Drawing.Size(23, 22)
        Me.btn_Serie.ToolTipText = "Informar Números de Série"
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
        Me.GroupBox1.Controls.Add(Me.lab_FrPagto)
        Me.GroupBox1.Controls.Add(Me.lab_DtEmissao)
        Me.GroupBox1.Controls.Add(Me.lab_Tipo_Atendimento)
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Pedido)
        Me.GroupBox1.Controls.Add(Me.lbl_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1119, 67)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'lab_FrPagto
        '
        Me.lab_FrPagto.AutoSize = True
        Me.lab_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_FrPagto.Location = New System.Drawing.Point(552, 19)
        Me.lab_FrPagto.Name = "lab_FrPagto"
        Me.lab_FrPagto.Size = New System.Drawing.Size(119, 13)
        Me.lab_FrPagto.TabIndex = 71
        Me.lab_FrPagto.Text = "FORMA PAGAMENTO"
        Me.lab_FrPagto.Visible = False
        '
        'lab_DtEmissao
        '
        Me.lab_DtEmissao.AutoSize = True
        Me.lab_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_DtEmissao.Location = New System.Drawing.Point(439, 19)
        Me.lab_DtEmissao.Name = "lab_DtEmissao"
        Me.lab_DtEmissao.Size = New System.Drawing.Size(92, 13)
        Me.lab_DtEmissao.TabIndex = 70
        Me.lab_DtEmissao.Text = "DATA EMISSAO"
        Me.lab_DtEmissao.Visible = False
        '
        'lab_Tipo_Atendimento
        '
        Me.lab_Tipo_Atendimento.AutoSize = True
        Me.lab_Tipo_Atendimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Tipo_Atendimento.Location = New System.Drawing.Point(306, 19)
        Me.lab_Tipo_Atendimento.Name = "lab_Tipo_Atendimento"
        Me.lab_Tipo_Atendimento.Size = New System.Drawing.Size(116, 13)
        Me.lab_Tipo_Atendimento.TabIndex = 69
        Me.lab_Tipo_Atendimento.Text = "TIPO ATENDIMENTO"
        Me.lab_Tipo_Atendimento.Visible = False
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(224, 19)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 68
        Me.lbl_ID.Text = "00000"
        '
        'ed_Pedido
        '
        Me.ed_Pedido.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Pedido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Pedido.Location = New System.Drawing.Point(158, 15)
        Me.ed_Pedido.Name = "ed_Pedido"
        Me.ed_Pedido.Size = New System.Drawing.Size(60, 21)
        Me.ed_Pedido.TabIndex = 67
        Me.ed_Pedido.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Fornecedor
        '
        Me.lbl_Fornecedor.AutoSize = True
        Me.lbl_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Fornecedor.Location = New System.Drawing.Point(224, 43)
        Me.lbl_Fornecedor.Name = "lbl_Fornecedor"
        Me.lbl_Fornecedor.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Fornecedor.TabIndex = 55
        Me.lbl_Fornecedor.Text = "CLIENTE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(97, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Cliente"
        '
        'ed_Fornecedor
        '
        Me.ed_Fornecedor.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Fornecedor.Location = New System.Drawing.Point(158, 39)
        Me.ed_Fornecedor.Name = "ed_Fornecedor"
        Me.ed_Fornecedor.Size = New System.Drawing.Size(60, 21)
        Me.ed_Fornecedor.TabIndex = 45
        Me.ed_Fornecedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(66, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'txt_Hora_Inicio
        '
        Me.txt_Hora_Inicio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Inicio.Location = New System.Drawing.Point(158, 3)
        Me.txt_Hora_Inicio.Name = "txt_Hora_Inicio"
        Me.txt_Hora_Inicio.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Inicio.TabIndex = 14
        Me.txt_Hora_Inicio.Tag = "tag_hora_inicio"
        Me.txt_Hora_Inicio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(85, 7)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 13)
        Me.Label13.TabIndex = 233
        Me.Label13.Tag = "tag_hora_inicio"
        Me.Label13.Text = "Hora Início"
        '
        'txt_HrFim
        '
        Me.txt_HrFim.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_HrFim.Location = New System.Drawing.Point(158, 3)
        Me.txt_HrFim.MaxLength = 8
        Me.txt_HrFim.Name = "txt_HrFim"
        Me.txt_HrFim.Size = New System.Drawing.Size(60, 21)
        Me.txt_HrFim.TabIndex = 15
        Me.txt_HrFim.Tag = "tag_hrfim"
        Me.txt_HrFim.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(94, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(49, 13)
        Me.Label38.TabIndex = 232
        Me.Label38.Tag = "tag_hrfim"
        Me.Label38.Text = "Hora Fim"
        '
        'txt_PrComissao
        '
        Me.txt_PrComissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrComissao.Location = New System.Drawing.Point(158, 3)
        Me.txt_PrComissao.Name = "txt_PrComissao"
        Me.txt_PrComissao.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrComissao.TabIndex = 13
        Me.txt_PrComissao.Tag = "tag_PrComissao"
        Me.txt_PrComissao.Text = "0,00"
        Me.txt_PrComissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(77, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 222
        Me.Label5.Tag = "tag_PrComissao"
        Me.Label5.Text = "% Comissão"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(158, 3)
        Me.txt_OBS.MaxLength = 500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Size = New System.Drawing.Size(630, 46)
        Me.txt_OBS.TabIndex = 24
        Me.txt_OBS.Tag = "tag_OBS"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(73, 7)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 13)
        Me.Label24.TabIndex = 109
        Me.Label24.Tag = "tag_OBS"
        Me.Label24.Text = "Observações"
        '
        'lbl_Tecnico
        '
        Me.lbl_Tecnico.AutoSize = True
        Me.lbl_Tecnico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tecnico.Location = New System.Drawing.Point(250, 7)
        Me.lbl_Tecnico.Name = "lbl_Tecnico"
        Me.lbl_Tecnico.Size = New System.Drawing.Size(54, 13)
        Me.lbl_Tecnico.TabIndex = 7
        Me.lbl_Tecnico.Text = "TECNICO"
        '
        'btn_Tecnico
        '
        Me.btn_Tecnico.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tecnico.Location = New System.Drawing.Point(219, 2)
        Me.btn_Tecnico.Name = "btn_Tecnico"
        Me.btn_Tecnico.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tecnico.TabIndex = 5
        Me.btn_Tecnico.Text = "..."
        Me.btn_Tecnico.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tecnico.UseVisualStyleBackColor = True
        '
        'txt_Tecnico
        '
        Me.txt_Tecnico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tecnico.Location = New System.Drawing.Point(158, 3)
        Me.txt_Tecnico.Name = "txt_Tecnico"
        Me.txt_Tecnico.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tecnico.TabIndex = 4
        Me.txt_Tecnico.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(158, 3)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal.TabIndex = 10
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(91, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Vl. Total"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(75, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Vl. Unitário"
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.Location = New System.Drawing.Point(158, 3)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario.TabIndex = 8
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(71, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Quantidade"
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(158, 3)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 6
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Servico
        '
        Me.lbl_Servico.AutoSize = True
        Me.lbl_Servico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Servico.Location = New System.Drawing.Point(250, 7)
        Me.lbl_Servico.Name = "lbl_Servico"
        Me.lbl_Servico.Size = New System.Drawing.Size(55, 13)
        Me.lbl_Servico.TabIndex = 4
        Me.lbl_Servico.Text = "SERVICO"
        '
        'btn_Servico
        '
        Me.btn_Servico.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Servico.Location = New System.Drawing.Point(219, 2)
        Me.btn_Servico.Name = "btn_Servico"
        Me.btn_Servico.Size = New System.Drawing.Size(25, 23)
        Me.btn_Servico.TabIndex = 3
        Me.btn_Servico.Text = "..."
        Me.btn_Servico.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Servico.UseVisualStyleBackColor = True
        '
        'txt_Servico
        '
        Me.txt_Servico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Servico.Location = New System.Drawing.Point(158, 3)
        Me.txt_Servico.Name = "txt_Servico"
        Me.txt_Servico.Size = New System.Drawing.Size(60, 21)
        Me.txt_Servico.TabIndex = 2
        Me.txt_Servico.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(158, 3)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 1
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(108, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Item"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.StatusStrip1)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Produtos)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.ed_TotalQuantidade)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 651)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1119, 90)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Valores Totais Itens"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 65)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1113, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(117, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(68, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "VL.  Serviços"
        '
        'ed_TotalVl_Produtos
        '
        Me.ed_TotalVl_Produtos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Produtos.Location = New System.Drawing.Point(99, 34)
        Me.ed_TotalVl_Produtos.Name = "ed_TotalVl_Produtos"
        Me.ed_TotalVl_Produtos.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Produtos.TabIndex = 81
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
        Me.ed_TotalQuantidade.TabIndex = 67
        Me.ed_TotalQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(500, 17)
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.Panel1.Controls.Add(Me.Panel19)
        Me.Panel1.Controls.Add(Me.Panel18)
        Me.Panel1.Controls.Add(Me.Panel17)
        Me.Panel1.Controls.Add(Me.Panel21)
        Me.Panel1.Controls.Add(Me.Panel20)
        Me.Panel1.Controls.Add(Me.Panel16)
        Me.Panel1.Controls.Add(Me.Panel15)
        Me.Panel1.Controls.Add(Me.Panel14)
        Me.Panel1.Controls.Add(Me.Panel13)
        Me.Panel1.Controls.Add(Me.Panel12)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Controls.Add(Me.Panel22)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.pnl_Vl_Total_Item_Moeda)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.pnl_Vl_Unitario_Moeda)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.stb_Usuarios)
        Me.Panel1.Controls.Add(Me.Label33)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 92)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1119, 403)
        Me.Panel1.TabIndex = 2
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.txt_OBS)
        Me.Panel19.Controls.Add(Me.Label24)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 563)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(1102, 49)
        Me.Panel19.TabIndex = 21
        Me.Panel19.Tag = "tag_OBS"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.txt_Departamento)
        Me.Panel18.Controls.Add(Me.Label11)
        Me.Panel18.Controls.Add(Me.btn_Departamento)
        Me.Panel18.Controls.Add(Me.lbl_Departamento)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 539)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(1102, 24)
        Me.Panel18.TabIndex = 20
        Me.Panel18.Tag = "tag_Departamento"
        '
        'txt_Departamento
        '
        Me.txt_Departamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Departamento.Location = New System.Drawing.Point(158, 3)
        Me.txt_Departamento.Name = "txt_Departamento"
        Me.txt_Departamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Departamento.TabIndex = 22
        Me.txt_Departamento.Tag = "tag_Departamento"
        Me.txt_Departamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(67, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 13)
        Me.Label11.TabIndex = 304
        Me.Label11.Tag = "tag_Departamento"
        Me.Label11.Text = "Departamento"
        '
        'btn_Departamento
        '
        Me.btn_Departamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Departamento.Location = New System.Drawing.Point(219, 2)
        Me.btn_Departamento.Name = "btn_Departamento"
        Me.btn_Departamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Departamento.TabIndex = 23
        Me.btn_Departamento.Tag = "tag_Departamento"
        Me.btn_Departamento.Text = "..."
        Me.btn_Departamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Departamento.UseVisualStyleBackColor = True
        '
        'lbl_Departamento
        '
        Me.lbl_Departamento.AutoSize = True
        Me.lbl_Departamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Departamento.Location = New System.Drawing.Point(250, 7)
        Me.lbl_Departamento.Name = "lbl_Departamento"
        Me.lbl_Departamento.Size = New System.Drawing.Size(97, 13)
        Me.lbl_Departamento.TabIndex = 305
        Me.lbl_Departamento.Tag = ""
        Me.lbl_Departamento.Text = "DEPARTAMENTO"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.txt_SubDepartamento)
        Me.Panel17.Controls.Add(Me.Label20)
        Me.Panel17.Controls.Add(Me.btn_SubDepartamento)
        Me.Panel17.Controls.Add(Me.lbl_SubDepartamento)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 515)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1102, 24)
        Me.Panel17.TabIndex = 19
        Me.Panel17.Tag = "tag_SubDepartamento"
        '
        'txt_SubDepartamento
        '
        Me.txt_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubDepartamento.Location = New System.Drawing.Point(158, 3)
        Me.txt_SubDepartamento.Name = "txt_SubDepartamento"
        Me.txt_SubDepartamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubDepartamento.TabIndex = 20
        Me.txt_SubDepartamento.Tag = "tag_SubDepartamento"
        Me.txt_SubDepartamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(45, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(98, 13)
        Me.Label20.TabIndex = 306
        Me.Label20.Tag = "tag_SubDepartamento"
        Me.Label20.Text = "Sub-Departamento"
        '
        'btn_SubDepartamento
        '
        Me.btn_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubDepartamento.Location = New System.Drawing.Point(219, 2)
        Me.btn_SubDepartamento.Name = "btn_SubDepartamento"
        Me.btn_SubDepartamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubDepartamento.TabIndex = 21
        Me.btn_SubDepartamento.Tag = "tag_SubDepartamento"
        Me.btn_SubDepartamento.Text = "..."
        Me.btn_SubDepartamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubDepartamento.UseVisualStyleBackColor = True
        '
        'lbl_SubDepartamento
        '
        Me.lbl_SubDepartamento.AutoSize = True
        Me.lbl_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubDepartamento.Location = New System.Drawing.Point(250, 7)
        Me.lbl_SubDepartamento.Name = "lbl_SubDepartamento"
        Me.lbl_SubDepartamento.Size = New System.Drawing.Size(119, 13)
        Me.lbl_SubDepartamento.TabIndex = 307
        Me.lbl_SubDepartamento.Tag = ""
        Me.lbl_SubDepartamento.Text = "SUBDEPARTAMENTO"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txt_Horimetro_Final)
        Me.Panel21.Controls.Add(Me.Label15)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 491)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(1102, 24)
        Me.Panel21.TabIndex = 18
        Me.Panel21.Tag = "tag_Horimetro_Final"
        '
        'txt_Horimetro_Final
        '
        Me.txt_Horimetro_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Horimetro_Final.Location = New System.Drawing.Point(158, 3)
        Me.txt_Horimetro_Final.Name = "txt_Horimetro_Final"
        Me.txt_Horimetro_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_Horimetro_Final.TabIndex = 223
        Me.txt_Horimetro_Final.Tag = "tag_Horimetro_Final"
        Me.txt_Horimetro_Final.Text = "0,00"
        Me.txt_Horimetro_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(64, 7)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(79, 13)
        Me.Label15.TabIndex = 224
        Me.Label15.Tag = "tag_Horimetro_Final"
        Me.Label15.Text = "Horimetro Final"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.txt_Horimetro_Inicial)
        Me.Panel20.Controls.Add(Me.Label14)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 467)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1102, 24)
        Me.Panel20.TabIndex = 17
        Me.Panel20.Tag = "tag_Horimetro_Inicial"
        '
        'txt_Horimetro_Inicial
        '
        Me.txt_Horimetro_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Horimetro_Inicial.Location = New System.Drawing.Point(158, 3)
        Me.txt_Horimetro_Inicial.Name = "txt_Horimetro_Inicial"
        Me.txt_Horimetro_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_Horimetro_Inicial.TabIndex = 223
        Me.txt_Horimetro_Inicial.Tag = "tag_Horimetro_Inicial"
        Me.txt_Horimetro_Inicial.Text = "0,00"
        Me.txt_Horimetro_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(59, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 224
        Me.Label14.Tag = "tag_Horimetro_Inicial"
        Me.Label14.Text = "Horimetro Inicial"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.txt_Hora_Fim_Tarde)
        Me.Panel16.Controls.Add(Me.Label9)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 443)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1102, 24)
        Me.Panel16.TabIndex = 16
        Me.Panel16.Tag = "tag_Hora_Fim_Tarde"
        '
        'txt_Hora_Fim_Tarde
        '
        Me.txt_Hora_Fim_Tarde.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Fim_Tarde.Location = New System.Drawing.Point(158, 3)
        Me.txt_Hora_Fim_Tarde.MaxLength = 8
        Me.txt_Hora_Fim_Tarde.Name = "txt_Hora_Fim_Tarde"
        Me.txt_Hora_Fim_Tarde.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Fim_Tarde.TabIndex = 19
        Me.txt_Hora_Fim_Tarde.Tag = "tag_Hora_Fim_Tarde"
        Me.txt_Hora_Fim_Tarde.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(56, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(87, 13)
        Me.Label9.TabIndex = 267
        Me.Label9.Tag = "tag_Hora_Fim_Tarde"
        Me.Label9.Text = "Hora Fim - Tarde"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txt_Hora_Inicio_Tarde)
        Me.Panel15.Controls.Add(Me.Label8)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 419)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1102, 24)
        Me.Panel15.TabIndex = 15
        Me.Panel15.Tag = "tag_Hora_Inicio_Tarde"
        '
        'txt_Hora_Inicio_Tarde
        '
        Me.txt_Hora_Inicio_Tarde.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Inicio_Tarde.Location = New System.Drawing.Point(158, 3)
        Me.txt_Hora_Inicio_Tarde.Name = "txt_Hora_Inicio_Tarde"
        Me.txt_Hora_Inicio_Tarde.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Inicio_Tarde.TabIndex = 18
        Me.txt_Hora_Inicio_Tarde.Tag = "tag_Hora_Inicio_Tarde"
        Me.txt_Hora_Inicio_Tarde.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(47, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 13)
        Me.Label8.TabIndex = 268
        Me.Label8.Tag = "tag_Hora_Inicio_Tarde"
        Me.Label8.Text = "Hora Início - Tarde"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.txt_Hora_Fim_Manha)
        Me.Panel14.Controls.Add(Me.Label6)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 395)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1102, 24)
        Me.Panel14.TabIndex = 14
        Me.Panel14.Tag = "tag_Hora_Fim_Manha"
        '
        'txt_Hora_Fim_Manha
        '
        Me.txt_Hora_Fim_Manha.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Fim_Manha.Location = New System.Drawing.Point(158, 3)
        Me.txt_Hora_Fim_Manha.MaxLength = 8
        Me.txt_Hora_Fim_Manha.Name = "txt_Hora_Fim_Manha"
        Me.txt_Hora_Fim_Manha.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Fim_Manha.TabIndex = 17
        Me.txt_Hora_Fim_Manha.Tag = "tag_Hora_Fim_Manha"
        Me.txt_Hora_Fim_Manha.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(52, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 263
        Me.Label6.Tag = "tag_Hora_Fim_Manha"
        Me.Label6.Text = "Hora Fim - Manhã"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.txt_Hora_Inicio_Manha)
        Me.Panel13.Controls.Add(Me.Label2)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 371)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1102, 24)
        Me.Panel13.TabIndex = 13
        Me.Panel13.Tag = "tag_Hora_Inicio_Manha"
        '
        'txt_Hora_Inicio_Manha
        '
        Me.txt_Hora_Inicio_Manha.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Inicio_Manha.Location = New System.Drawing.Point(158, 3)
        Me.txt_Hora_Inicio_Manha.Name = "txt_Hora_Inicio_Manha"
        Me.txt_Hora_Inicio_Manha.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Inicio_Manha.TabIndex = 16
        Me.txt_Hora_Inicio_Manha.Tag = "tag_Hora_Inicio_Manha"
        Me.txt_Hora_Inicio_Manha.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(43, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 264
        Me.Label2.Tag = "tag_Hora_Inicio_Manha"
        Me.Label2.Text = "Hora Início - Manhã"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.txt_HrFim)
        Me.Panel12.Controls.Add(Me.Label38)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 347)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1102, 24)
        Me.Panel12.TabIndex = 12
        Me.Panel12.Tag = "tag_hrfim"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.txt_Hora_Inicio)
        Me.Panel11.Controls.Add(Me.Label13)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 323)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1102, 24)
        Me.Panel11.TabIndex = 11
        Me.Panel11.Tag = "tag_hora_inicio"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.txt_Dt_Servico)
        Me.Panel22.Controls.Add(Me.Label16)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 299)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(1102, 24)
        Me.Panel22.TabIndex = 10
        Me.Panel22.Tag = "tag_Data_Servico"
        '
        'txt_Dt_Servico
        '
        Me.txt_Dt_Servico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Dt_Servico.Location = New System.Drawing.Point(158, 3)
        Me.txt_Dt_Servico.Name = "txt_Dt_Servico"
        Me.txt_Dt_Servico.Size = New System.Drawing.Size(86, 21)
        Me.txt_Dt_Servico.TabIndex = 223
        Me.txt_Dt_Servico.Tag = "tag_Data_Servico"
        Me.txt_Dt_Servico.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(60, 7)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(83, 13)
        Me.Label16.TabIndex = 224
        Me.Label16.Tag = "tag_Data_Servico"
        Me.Label16.Text = "Data do Serviço"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.txt_PrComissao)
        Me.Panel10.Controls.Add(Me.Label5)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 275)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1102, 24)
        Me.Panel10.TabIndex = 9
        Me.Panel10.Tag = "tag_PrComissao"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.txt_PrDesconto)
        Me.Panel9.Controls.Add(Me.Label30)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 251)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1102, 24)
        Me.Panel9.TabIndex = 8
        Me.Panel9.Tag = "tag_prdesconto"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(158, 3)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 12
        Me.txt_PrDesconto.Tag = "tag_prdesconto"
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(77, 7)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(66, 13)
        Me.Label30.TabIndex = 272
        Me.Label30.Tag = "tag_prdesconto"
        Me.Label30.Text = "% Desconto"
        '
        'pnl_Vl_Total_Item_Moeda
        '
        Me.pnl_Vl_Total_Item_Moeda.Controls.Add(Me.ed_Vl_Total_Item_Moeda)
        Me.pnl_Vl_Total_Item_Moeda.Controls.Add(Me.Label_Vl_Total_Item_Moeda)
        Me.pnl_Vl_Total_Item_Moeda.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Vl_Total_Item_Moeda.Location = New System.Drawing.Point(0, 227)
        Me.pnl_Vl_Total_Item_Moeda.Name = "pnl_Vl_Total_Item_Moeda"
        Me.pnl_Vl_Total_Item_Moeda.Size = New System.Drawing.Size(1102, 24)
        Me.pnl_Vl_Total_Item_Moeda.TabIndex = 129
        Me.pnl_Vl_Total_Item_Moeda.Tag = "tag_Vl_Total_Item_Moeda"
        '
        'ed_Vl_Total_Item_Moeda
        '
        Me.ed_Vl_Total_Item_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Vl_Total_Item_Moeda.Location = New System.Drawing.Point(158, 3)
        Me.ed_Vl_Total_Item_Moeda.Name = "ed_Vl_Total_Item_Moeda"
        Me.ed_Vl_Total_Item_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.ed_Vl_Total_Item_Moeda.TabIndex = 8
        Me.ed_Vl_Total_Item_Moeda.Tag = "tag_Vl_Total_Item_Moeda"
        Me.ed_Vl_Total_Item_Moeda.Text = "0,00"
        Me.ed_Vl_Total_Item_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label_Vl_Total_Item_Moeda
        '
        Me.Label_Vl_Total_Item_Moeda.AutoSize = True
        Me.Label_Vl_Total_Item_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Vl_Total_Item_Moeda.Location = New System.Drawing.Point(37, 7)
        Me.Label_Vl_Total_Item_Moeda.Name = "Label_Vl_Total_Item_Moeda"
        Me.Label_Vl_Total_Item_Moeda.Size = New System.Drawing.Size(106, 13)
        Me.Label_Vl_Total_Item_Moeda.TabIndex = 58
        Me.Label_Vl_Total_Item_Moeda.Tag = "tag_Vl_Total_Item_Moeda"
        Me.Label_Vl_Total_Item_Moeda.Text = "Vl. Total Item Moeda"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.txt_VlDesconto)
        Me.Panel8.Controls.Add(Me.Label31)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 203)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1102, 24)
        Me.Panel8.TabIndex = 7
        Me.Panel8.Tag = "tag_vldesconto"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(158, 3)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 11
        Me.txt_VlDesconto.Tag = "tag_vldesconto"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(64, 7)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(79, 13)
        Me.Label31.TabIndex = 271
        Me.Label31.Tag = "tag_vldesconto"
        Me.Label31.Text = "Valor Desconto"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.ed_VlTotal)
        Me.Panel7.Controls.Add(Me.Label12)
        Me.Panel7.Controls.Add(Me.lbl_Tabela_Preco)
        Me.Panel7.Controls.Add(Me.lbl_Tabela_Preco_Nome)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 179)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1102, 24)
        Me.Panel7.TabIndex = 6
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(677, 6)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Tabela_Preco.TabIndex = 259
        Me.lbl_Tabela_Preco.Text = "CODIGO TABELA PRECO"
        Me.lbl_Tabela_Preco.Visible = False
        '
        'lbl_Tabela_Preco_Nome
        '
        Me.lbl_Tabela_Preco_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco_Nome.Location = New System.Drawing.Point(250, 6)
        Me.lbl_Tabela_Preco_Nome.Name = "lbl_Tabela_Preco_Nome"
        Me.lbl_Tabela_Preco_Nome.Size = New System.Drawing.Size(421, 13)
        Me.lbl_Tabela_Preco_Nome.TabIndex = 0
        Me.lbl_Tabela_Preco_Nome.Text = "TABELA PRECO"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.Panel6.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.Panel6.Controls.Add(Me.txt_VlUnitario)
        Me.Panel6.Controls.Add(Me.Label10)
        Me.Panel6.Controls.Add(Me.btn_TabelaPreco)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 155)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1102, 24)
        Me.Panel6.TabIndex = 5
        '
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(312, 7)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(49, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 263
        Me.lab_Motivo_VlUnitario.Text = "Motivo "
        Me.lab_Motivo_VlUnitario.Visible = False
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(374, 3)
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(446, 21)
        Me.txt_Motivo_VlUnitario.TabIndex = 262
        Me.txt_Motivo_VlUnitario.Visible = False
        '
        'btn_TabelaPreco
        '
        Me.btn_TabelaPreco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaPreco.Location = New System.Drawing.Point(245, 2)
        Me.btn_TabelaPreco.Name = "btn_TabelaPreco"
        Me.btn_TabelaPreco.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaPreco.TabIndex = 9
        Me.btn_TabelaPreco.Text = "..."
        Me.btn_TabelaPreco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaPreco.UseVisualStyleBackColor = True
        '
        'pnl_Vl_Unitario_Moeda
        '
        Me.pnl_Vl_Unitario_Moeda.Controls.Add(Me.txt_Vl_Unitario_Moeda)
        Me.pnl_Vl_Unitario_Moeda.Controls.Add(Me.Label_Vl_Unitario_Moeda)
        Me.pnl_Vl_Unitario_Moeda.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Vl_Unitario_Moeda.Location = New System.Drawing.Point(0, 131)
        Me.pnl_Vl_Unitario_Moeda.Name = "pnl_Vl_Unitario_Moeda"
        Me.pnl_Vl_Unitario_Moeda.Size = New System.Drawing.Size(1102, 24)
        Me.pnl_Vl_Unitario_Moeda.TabIndex = 128
        Me.pnl_Vl_Unitario_Moeda.Tag = "tag_Vl_Unitario_Moeda"
        '
        'txt_Vl_Unitario_Moeda
        '
        Me.txt_Vl_Unitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vl_Unitario_Moeda.Location = New System.Drawing.Point(158, 3)
        Me.txt_Vl_Unitario_Moeda.Name = "txt_Vl_Unitario_Moeda"
        Me.txt_Vl_Unitario_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.txt_Vl_Unitario_Moeda.TabIndex = 8
        Me.txt_Vl_Unitario_Moeda.Tag = "tag_Vl_Unitario_Moeda"
        Me.txt_Vl_Unitario_Moeda.Text = "0,00"
        Me.txt_Vl_Unitario_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label_Vl_Unitario_Moeda
        '
        Me.Label_Vl_Unitario_Moeda.AutoSize = True
        Me.Label_Vl_Unitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Vl_Unitario_Moeda.Location = New System.Drawing.Point(49, 7)
        Me.Label_Vl_Unitario_Moeda.Name = "Label_Vl_Unitario_Moeda"
        Me.Label_Vl_Unitario_Moeda.Size = New System.Drawing.Size(94, 13)
        Me.Label_Vl_Unitario_Moeda.TabIndex = 58
        Me.Label_Vl_Unitario_Moeda.Tag = "tag_Vl_Unitario_Moeda"
        Me.Label_Vl_Unitario_Moeda.Text = "Vl. Unitário Moeda"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txt_NrQuantidade)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.lbl_Unidade)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 107)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1102, 24)
        Me.Panel5.TabIndex = 4
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(250, 7)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 7
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label19)
        Me.Panel4.Controls.Add(Me.txt_Tecnico)
        Me.Panel4.Controls.Add(Me.lbl_Tecnico)
        Me.Panel4.Controls.Add(Me.btn_Tecnico)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 83)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1102, 24)
        Me.Panel4.TabIndex = 3
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(93, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 13)
        Me.Label19.TabIndex = 211
        Me.Label19.Text = "Técnico"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.txt_Servico)
        Me.Panel3.Controls.Add(Me.btn_Servico)
        Me.Panel3.Controls.Add(Me.lbl_Servico)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 59)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1102, 24)
        Me.Panel3.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(94, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(49, 13)
        Me.Label17.TabIndex = 190
        Me.Label17.Text = "Serviço"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ed_Item)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 35)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1102, 24)
        Me.Panel2.TabIndex = 1
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 13)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1102, 22)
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
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 17)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label33.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label33.Location = New System.Drawing.Point(0, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(131, 13)
        Me.Label33.TabIndex = 127
        Me.Label33.Text = "Lançamento dos Serviços "
        '
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_SERVICO, Me.DS_SERVICO, Me.CD_TECNICO, Me.DS_TECNICO, Me.DS_DEPARTAMENTO, Me.DS_SUBDEPARTAMENTO, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_UNITARIO_MOEDA, Me.VL_TOTAL, Me.VL_DESCONTO, Me.VL_TOTAL_MOEDA, Me.CD_ID, Me.Cancelado})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 495)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(1119, 156)
        Me.dgv_Detalhamento.TabIndex = 3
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
        'CD_SERVICO
        '
        Me.CD_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SERVICO.DataPropertyName = "CD_SERVICO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_SERVICO.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_SERVICO.HeaderText = "Cód."
        Me.CD_SERVICO.Name = "CD_SERVICO"
        Me.CD_SERVICO.Width = 40
        '
        'DS_SERVICO
        '
        Me.DS_SERVICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_SERVICO.DataPropertyName = "DS_SERVICO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_SERVICO.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_SERVICO.FillWeight = 129.813!
        Me.DS_SERVICO.HeaderText = "Serviço"
        Me.DS_SERVICO.Name = "DS_SERVICO"
        '
        'CD_TECNICO
        '
        Me.CD_TECNICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_TECNICO.DataPropertyName = "CD_TECNICO"
        Me.CD_TECNICO.HeaderText = "Cód. Técnico"
        Me.CD_TECNICO.Name = "CD_TECNICO"
        '
        'DS_TECNICO
        '
        Me.DS_TECNICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_TECNICO.DataPropertyName = "DS_TECNICO"
        Me.DS_TECNICO.HeaderText = "Nome do Técnico"
        Me.DS_TECNICO.Name = "DS_TECNICO"
        Me.DS_TECNICO.Width = 500
        '
        'DS_DEPARTAMENTO
        '
        Me.DS_DEPARTAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_DEPARTAMENTO.DataPropertyName = "DS_DEPARTAMENTO"
        Me.DS_DEPARTAMENTO.HeaderText = "Departamento"
        Me.DS_DEPARTAMENTO.Name = "DS_DEPARTAMENTO"
        Me.DS_DEPARTAMENTO.Width = 125
        '
        'DS_SUBDEPARTAMENTO
        '
        Me.DS_SUBDEPARTAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SUBDEPARTAMENTO.DataPropertyName = "DS_SUBDEPARTAMENTO"
        Me.DS_SUBDEPARTAMENTO.HeaderText = "Sub-Depart."
        Me.DS_SUBDEPARTAMENTO.Name = "DS_SUBDEPARTAMENTO"
        Me.DS_SUBDEPARTAMENTO.Width = 125
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle5
        Me.NR_QUANTIDADE.FillWeight = 77.7769!
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle6
        Me.VL_UNITARIO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        '
        'VL_UNITARIO_MOEDA
        '
        Me.VL_UNITARIO_MOEDA.DataPropertyName = "VL_UNITARIO_MOEDA"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_MOEDA.DefaultCellStyle = DataGridViewCellStyle7
        Me.VL_UNITARIO_MOEDA.HeaderText = "Vl. Unit. Moeda"
        Me.VL_UNITARIO_MOEDA.Name = "VL_UNITARIO_MOEDA"
        Me.VL_UNITARIO_MOEDA.Width = 105
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle8
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        Me.VL_DESCONTO.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.Width = 92
        '
        'VL_TOTAL_MOEDA
        '
        Me.VL_TOTAL_MOEDA.DataPropertyName = "VL_TOTAL_MOEDA"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_MOEDA.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_TOTAL_MOEDA.HeaderText = "Vl. Total Moeda"
        Me.VL_TOTAL_MOEDA.Name = "VL_TOTAL_MOEDA"
        Me.VL_TOTAL_MOEDA.Width = 106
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
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Cancelado.DefaultCellStyle = DataGridViewCellStyle10
        Me.Cancelado.HeaderText = "Cancelado"
        Me.Cancelado.Name = "Cancelado"
        Me.Cancelado.Width = 82
        '
        'frm_Ordem_Servico_Servicos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1119, 741)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Ordem_Servico_Servicos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Ordem de Serviço - Lançamento Serviços"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.pnl_Vl_Total_Item_Moeda.ResumeLayout(False)
        Me.pnl_Vl_Total_Item_Moeda.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.pnl_Vl_Unitario_Moeda.ResumeLayout(False)
        Me.pnl_Vl_Unitario_Moeda.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
