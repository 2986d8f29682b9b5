Partial Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Ordem_Servico_Equipamentos))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Serie = New System.Windows.Forms.ToolStripButton()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Pedido = New System.Windows.Forms.TextBox()
        Me.lbl_Fornecedor = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Fornecedor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_IsolacaoBOBBOB = New System.Windows.Forms.TextBox()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_IsolacaoBOBMassa = New System.Windows.Forms.TextBox()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_TesteAVazio = New System.Windows.Forms.TextBox()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Solucao = New System.Windows.Forms.TextBox()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Defeito = New System.Windows.Forms.TextBox()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Corrente = New System.Windows.Forms.TextBox()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_NroSerie = New System.Windows.Forms.TextBox()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Setor = New System.Windows.Forms.TextBox()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Tensao = New System.Windows.Forms.TextBox()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_RPM = New System.Windows.Forms.TextBox()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Potencia = New System.Windows.Forms.TextBox()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Modelo = New System.Windows.Forms.TextBox()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Eletronico_Marca = New System.Windows.Forms.TextBox()
        Me.pnl_Transbordo_Na_Carga = New System.Windows.Forms.Panel()
        Me.label_Transbordo_Na_Carga = New System.Windows.Forms.Label()
        Me.txt_Transbordo_Na_Carga = New System.Windows.Forms.TextBox()
        Me.pnl_Remocoes = New System.Windows.Forms.Panel()
        Me.label_Remocoes = New System.Windows.Forms.Label()
        Me.txt_Remocoes = New System.Windows.Forms.TextBox()
        Me.pnl_Armador = New System.Windows.Forms.Panel()
        Me.label_Armador = New System.Windows.Forms.Label()
        Me.txt_Armador = New System.Windows.Forms.TextBox()
        Me.pnl_Armazem_Destimo = New System.Windows.Forms.Panel()
        Me.label_Armazem_Destimo = New System.Windows.Forms.Label()
        Me.txt_Armazem_Destimo = New System.Windows.Forms.TextBox()
        Me.pnl_Armazem_Origem = New System.Windows.Forms.Panel()
        Me.label_Armazem_Origem = New System.Windows.Forms.Label()
        Me.txt_Armazem_Origem = New System.Windows.Forms.TextBox()
        Me.pnl_Peso = New System.Windows.Forms.Panel()
        Me.label_Peso = New System.Windows.Forms.Label()
        Me.txt_Peso = New System.Windows.Forms.TextBox()
        Me.pnl_Nr_Qtd_Pesagem = New System.Windows.Forms.Panel()
        Me.label_Nr_Qtd_Pesagem = New System.Windows.Forms.Label()
        Me.txt_Nr_Qtd_Pesagem = New System.Windows.Forms.TextBox()
        Me.pnl_Hr_Desatracacao = New System.Windows.Forms.Panel()
        Me.label_Hr_Desatracacao = New System.Windows.Forms.Label()
        Me.txt_Hr_Desatracacao = New System.Windows.Forms.TextBox()
        Me.pnl_Dt_Desatracacao = New System.Windows.Forms.Panel()
        Me.label_Dt_Desatracacao = New System.Windows.Forms.Label()
        Me.txt_Dt_Desatracacao = New System.Windows.Forms.TextBox()
        Me.pnl_Hr_Atracacao = New System.Windows.Forms.Panel()
        Me.label_Hr_Atracacao = New System.Windows.Forms.Label()
        Me.txt_Hr_Atracacao = New System.Windows.Forms.TextBox()
        Me.pnl_Dt_Atracacao = New System.Windows.Forms.Panel()
        Me.label_Dt_Atracacao = New System.Windows.Forms.Label()
        Me.txt_Dt_Atracacao = New System.Windows.Forms.TextBox()
        Me.pnl_Hr_Chegada = New System.Windows.Forms.Panel()
        Me.label_Hr_Chegada = New System.Windows.Forms.Label()
        Me.txt_Hr_Chegada = New System.Windows.Forms.TextBox()
        Me.pnl_Calado_Saida = New System.Windows.Forms.Panel()
        Me.label_Calado_Saida = New System.Windows.Forms.Label()
        Me.txt_Calado_Saida = New System.Windows.Forms.TextBox()
        Me.pnl_Calado_Chegada = New System.Windows.Forms.Panel()
        Me.label_Obra = New System.Windows.Forms.Label()
        Me.txt_Calado_Chegada = New System.Windows.Forms.TextBox()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_HrEntrega = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.txt_DtEntrega = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.txt_Hora_Inicio = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txt_DtGarantia = New System.Windows.Forms.TextBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.txt_Quilometragem = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.txt_NrRenavam = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.txt_NrPlaca = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.txt_Ano_Modelo = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.txt_Ano_Fabricacao = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_NrSerie = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btn_Modelo = New System.Windows.Forms.Button()
        Me.lbl_Modelo = New System.Windows.Forms.Label()
        Me.txt_Modelo = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btn_Marca = New System.Windows.Forms.Button()
        Me.lbl_Marca = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_Marca = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txt_Veiculo = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.btn_Veiculo = New System.Windows.Forms.Button()
        Me.lbl_Veiculo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btn_Equipamento = New System.Windows.Forms.Button()
        Me.txt_Equipamento = New System.Windows.Forms.TextBox()
        Me.lbl_Equipamento = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_EQUIPAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_EQUIPAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PLACA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_ENTREGA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.pnl_Transbordo_Na_Carga.SuspendLayout()
        Me.pnl_Remocoes.SuspendLayout()
        Me.pnl_Armador.SuspendLayout()
        Me.pnl_Armazem_Destimo.SuspendLayout()
        Me.pnl_Armazem_Origem.SuspendLayout()
        Me.pnl_Peso.SuspendLayout()
        Me.pnl_Nr_Qtd_Pesagem.SuspendLayout()
        Me.pnl_Hr_Desatracacao.SuspendLayout()
        Me.pnl_Dt_Desatracacao.SuspendLayout()
        Me.pnl_Hr_Atracacao.SuspendLayout()
        Me.pnl_Dt_Atracacao.SuspendLayout()
        Me.pnl_Hr_Chegada.SuspendLayout()
        Me.pnl_Calado_Saida.SuspendLayout()
        Me.pnl_Calado_Chegada.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Serie, Me.Loading, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(781, 25)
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
        'separador2
        '
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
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
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Pedido)
        Me.GroupBox1.Controls.Add(Me.lbl_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Fornecedor)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(781, 67)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(220, 19)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 68
        Me.lbl_ID.Text = "00000"
        '
        'ed_Pedido
        '
        Me.ed_Pedido.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Pedido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Pedido.Location = New System.Drawing.Point(151, 15)
        Me.ed_Pedido.Name = "ed_Pedido"
        Me.ed_Pedido.Size = New System.Drawing.Size(60, 21)
        Me.ed_Pedido.TabIndex = 67
        Me.ed_Pedido.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Fornecedor
        '
        Me.lbl_Fornecedor.AutoSize = True
        Me.lbl_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Fornecedor.Location = New System.Drawing.Point(220, 43)
        Me.lbl_Fornecedor.Name = "lbl_Fornecedor"
        Me.lbl_Fornecedor.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Fornecedor.TabIndex = 55
        Me.lbl_Fornecedor.Text = "CLIENTE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(89, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Cliente"
        '
        'ed_Fornecedor
        '
        Me.ed_Fornecedor.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Fornecedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Fornecedor.Location = New System.Drawing.Point(151, 39)
        Me.ed_Fornecedor.Name = "ed_Fornecedor"
        Me.ed_Fornecedor.Size = New System.Drawing.Size(60, 21)
        Me.ed_Fornecedor.TabIndex = 45
        Me.ed_Fornecedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(58, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.pnl_Principal.Controls.Add(Me.Panel16)
        Me.pnl_Principal.Controls.Add(Me.Panel29)
        Me.pnl_Principal.Controls.Add(Me.Panel28)
        Me.pnl_Principal.Controls.Add(Me.Panel27)
        Me.pnl_Principal.Controls.Add(Me.Panel26)
        Me.pnl_Principal.Controls.Add(Me.Panel25)
        Me.pnl_Principal.Controls.Add(Me.Panel24)
        Me.pnl_Principal.Controls.Add(Me.Panel23)
        Me.pnl_Principal.Controls.Add(Me.Panel22)
        Me.pnl_Principal.Controls.Add(Me.Panel21)
        Me.pnl_Principal.Controls.Add(Me.Panel20)
        Me.pnl_Principal.Controls.Add(Me.Panel19)
        Me.pnl_Principal.Controls.Add(Me.Panel18)
        Me.pnl_Principal.Controls.Add(Me.Panel17)
        Me.pnl_Principal.Controls.Add(Me.pnl_Transbordo_Na_Carga)
        Me.pnl_Principal.Controls.Add(Me.pnl_Remocoes)
        Me.pnl_Principal.Controls.Add(Me.pnl_Armador)
        Me.pnl_Principal.Controls.Add(Me.pnl_Armazem_Destimo)
        Me.pnl_Principal.Controls.Add(Me.pnl_Armazem_Origem)
        Me.pnl_Principal.Controls.Add(Me.pnl_Peso)
        Me.pnl_Principal.Controls.Add(Me.pnl_Nr_Qtd_Pesagem)
        Me.pnl_Principal.Controls.Add(Me.pnl_Hr_Desatracacao)
        Me.pnl_Principal.Controls.Add(Me.pnl_Dt_Desatracacao)
        Me.pnl_Principal.Controls.Add(Me.pnl_Hr_Atracacao)
        Me.pnl_Principal.Controls.Add(Me.pnl_Dt_Atracacao)
        Me.pnl_Principal.Controls.Add(Me.pnl_Hr_Chegada)
        Me.pnl_Principal.Controls.Add(Me.pnl_Calado_Saida)
        Me.pnl_Principal.Controls.Add(Me.pnl_Calado_Chegada)
        Me.pnl_Principal.Controls.Add(Me.Panel15)
        Me.pnl_Principal.Controls.Add(Me.Panel14)
        Me.pnl_Principal.Controls.Add(Me.Panel13)
        Me.pnl_Principal.Controls.Add(Me.Panel12)
        Me.pnl_Principal.Controls.Add(Me.Panel11)
        Me.pnl_Principal.Controls.Add(Me.Panel10)
        Me.pnl_Principal.Controls.Add(Me.Panel9)
        Me.pnl_Principal.Controls.Add(Me.Panel8)
        Me.pnl_Principal.Controls.Add(Me.Panel7)
        Me.pnl_Principal.Controls.Add(Me.Panel6)
        Me.pnl_Principal.Controls.Add(Me.Panel4)
        Me.pnl_Principal.Controls.Add(Me.Panel3)
        Me.pnl_Principal.Controls.Add(Me.Panel2)
        Me.pnl_Principal.Controls.Add(Me.Panel1)
        Me.pnl_Principal.Controls.Add(Me.Panel5)
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Controls.Add(Me.Label12)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 92)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(781, 455)
        Me.pnl_Principal.TabIndex = 2
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.Label24)
        Me.Panel16.Controls.Add(Me.txt_OBS)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 1043)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(764, 54)
        Me.Panel16.TabIndex = 288
        Me.Panel16.Tag = "tag_Observacoes"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(64, 8)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 13)
        Me.Label24.TabIndex = 111
        Me.Label24.Tag = "tag_Observacoes"
        Me.Label24.Text = "Observações"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(151, 4)
        Me.txt_OBS.MaxLength = 500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Size = New System.Drawing.Size(610, 46)
        Me.txt_OBS.TabIndex = 110
        Me.txt_OBS.Tag = "tag_Observacoes"
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.Label29)
        Me.Panel29.Controls.Add(Me.txt_Eletronico_IsolacaoBOBBOB)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel29.Location = New System.Drawing.Point(0, 1019)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(764, 24)
        Me.Panel29.TabIndex = 315
        Me.Panel29.Tag = "tag_Eletronico_IsolacaoBOBBOB"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(40, 6)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(94, 13)
        Me.Label29.TabIndex = 249
        Me.Label29.Tag = "tag_Eletronico_IsolacaoBOBBOB"
        Me.Label29.Text = "Isolação BOB/BOB"
        '
        'txt_Eletronico_IsolacaoBOBBOB
        '
        Me.txt_Eletronico_IsolacaoBOBBOB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_IsolacaoBOBBOB.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_IsolacaoBOBBOB.MaxLength = 50
        Me.txt_Eletronico_IsolacaoBOBBOB.Name = "txt_Eletronico_IsolacaoBOBBOB"
        Me.txt_Eletronico_IsolacaoBOBBOB.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_IsolacaoBOBBOB.TabIndex = 244
        Me.txt_Eletronico_IsolacaoBOBBOB.Tag = "tag_Eletronico_IsolacaoBOBBOB"
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.Label28)
        Me.Panel28.Controls.Add(Me.txt_Eletronico_IsolacaoBOBMassa)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 995)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(764, 24)
        Me.Panel28.TabIndex = 314
        Me.Panel28.Tag = "tag_Eletronico_IsolacaoBOBMassa"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(30, 6)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(104, 13)
        Me.Label28.TabIndex = 249
        Me.Label28.Tag = "tag_Eletronico_IsolacaoBOBMassa"
        Me.Label28.Text = "Isolação BOB/Massa"
        '
        'txt_Eletronico_IsolacaoBOBMassa
        '
        Me.txt_Eletronico_IsolacaoBOBMassa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_IsolacaoBOBMassa.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_IsolacaoBOBMassa.MaxLength = 50
        Me.txt_Eletronico_IsolacaoBOBMassa.Name = "txt_Eletronico_IsolacaoBOBMassa"
        Me.txt_Eletronico_IsolacaoBOBMassa.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_IsolacaoBOBMassa.TabIndex = 244
        Me.txt_Eletronico_IsolacaoBOBMassa.Tag = "tag_Eletronico_IsolacaoBOBMassa"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.Label27)
        Me.Panel27.Controls.Add(Me.txt_Eletronico_TesteAVazio)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Location = New System.Drawing.Point(0, 971)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(764, 24)
        Me.Panel27.TabIndex = 313
        Me.Panel27.Tag = "tag_Eletronico_TesteAVazio"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(62, 6)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(72, 13)
        Me.Label27.TabIndex = 249
        Me.Label27.Tag = "tag_Eletronico_TesteAVazio"
        Me.Label27.Text = "Teste A Vazio"
        '
        'txt_Eletronico_TesteAVazio
        '
        Me.txt_Eletronico_TesteAVazio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_TesteAVazio.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_TesteAVazio.MaxLength = 50
        Me.txt_Eletronico_TesteAVazio.Name = "txt_Eletronico_TesteAVazio"
        Me.txt_Eletronico_TesteAVazio.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_TesteAVazio.TabIndex = 244
        Me.txt_Eletronico_TesteAVazio.Tag = "tag_Eletronico_TesteAVazio"
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.Label26)
        Me.Panel26.Controls.Add(Me.txt_Eletronico_Solucao)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 947)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(764, 24)
        Me.Panel26.TabIndex = 312
        Me.Panel26.Tag = "tag_Eletronico_Solucao"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(90, 6)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(44, 13)
        Me.Label26.TabIndex = 249
        Me.Label26.Tag = "tag_Eletronico_Solucao"
        Me.Label26.Text = "Solução"
        '
        'txt_Eletronico_Solucao
        '
        Me.txt_Eletronico_Solucao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Solucao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Solucao.MaxLength = 50
        Me.txt_Eletronico_Solucao.Name = "txt_Eletronico_Solucao"
        Me.txt_Eletronico_Solucao.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Solucao.TabIndex = 244
        Me.txt_Eletronico_Solucao.Tag = "tag_Eletronico_Solucao"
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.Label25)
        Me.Panel25.Controls.Add(Me.txt_Eletronico_Defeito)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 923)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(764, 24)
        Me.Panel25.TabIndex = 311
        Me.Panel25.Tag = "tag_Eletronico_Defeito"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(92, 6)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(42, 13)
        Me.Label25.TabIndex = 249
        Me.Label25.Tag = "tag_Eletronico_Defeito"
        Me.Label25.Text = "Defeito"
        '
        'txt_Eletronico_Defeito
        '
        Me.txt_Eletronico_Defeito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Defeito.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Defeito.MaxLength = 50
        Me.txt_Eletronico_Defeito.Name = "txt_Eletronico_Defeito"
        Me.txt_Eletronico_Defeito.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Defeito.TabIndex = 244
        Me.txt_Eletronico_Defeito.Tag = "tag_Eletronico_Defeito"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.Label20)
        Me.Panel24.Controls.Add(Me.txt_Eletronico_Corrente)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel24.Location = New System.Drawing.Point(0, 899)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(764, 24)
        Me.Panel24.TabIndex = 310
        Me.Panel24.Tag = "tag_Eletronico_Corrente"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(84, 6)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 13)
        Me.Label20.TabIndex = 249
        Me.Label20.Tag = "tag_Eletronico_Corrente"
        Me.Label20.Text = "Corrente"
        '
        'txt_Eletronico_Corrente
        '
        Me.txt_Eletronico_Corrente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Corrente.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Corrente.MaxLength = 50
        Me.txt_Eletronico_Corrente.Name = "txt_Eletronico_Corrente"
        Me.txt_Eletronico_Corrente.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Corrente.TabIndex = 244
        Me.txt_Eletronico_Corrente.Tag = "tag_Eletronico_Corrente"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.Label19)
        Me.Panel23.Controls.Add(Me.txt_Eletronico_NroSerie)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 875)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(764, 24)
        Me.Panel23.TabIndex = 309
        Me.Panel23.Tag = "tag_Eletronico_NroSerie"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(88, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(46, 13)
        Me.Label19.TabIndex = 249
        Me.Label19.Tag = "tag_Eletronico_NroSerie"
        Me.Label19.Text = "Nª Série"
        '
        'txt_Eletronico_NroSerie
        '
        Me.txt_Eletronico_NroSerie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_NroSerie.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_NroSerie.MaxLength = 50
        Me.txt_Eletronico_NroSerie.Name = "txt_Eletronico_NroSerie"
        Me.txt_Eletronico_NroSerie.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_NroSerie.TabIndex = 244
        Me.txt_Eletronico_NroSerie.Tag = "tag_Eletronico_NroSerie"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.Label18)
        Me.Panel22.Controls.Add(Me.txt_Eletronico_Setor)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 851)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(764, 24)
        Me.Panel22.TabIndex = 308
        Me.Panel22.Tag = "tag_Eletronico_Setor"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(101, 6)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(33, 13)
        Me.Label18.TabIndex = 249
        Me.Label18.Tag = "tag_Eletronico_Setor"
        Me.Label18.Text = "Setor"
        '
        'txt_Eletronico_Setor
        '
        Me.txt_Eletronico_Setor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Setor.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Setor.MaxLength = 50
        Me.txt_Eletronico_Setor.Name = "txt_Eletronico_Setor"
        Me.txt_Eletronico_Setor.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Setor.TabIndex = 244
        Me.txt_Eletronico_Setor.Tag = "tag_Eletronico_Setor"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.Label17)
        Me.Panel21.Controls.Add(Me.txt_Eletronico_Tensao)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 827)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(764, 24)
        Me.Panel21.TabIndex = 307
        Me.Panel21.Tag = "tag_Eletronico_Tensao"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(92, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(42, 13)
        Me.Label17.TabIndex = 249
        Me.Label17.Tag = "tag_Eletronico_Tensao"
        Me.Label17.Text = "Tensão"
        '
        'txt_Eletronico_Tensao
        '
        Me.txt_Eletronico_Tensao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Tensao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Tensao.MaxLength = 50
        Me.txt_Eletronico_Tensao.Name = "txt_Eletronico_Tensao"
        Me.txt_Eletronico_Tensao.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Tensao.TabIndex = 244
        Me.txt_Eletronico_Tensao.Tag = "tag_Eletronico_Tensao"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.Label15)
        Me.Panel20.Controls.Add(Me.txt_Eletronico_RPM)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 803)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(764, 24)
        Me.Panel20.TabIndex = 306
        Me.Panel20.Tag = "tag_Eletronico_RPM"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(98, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 13)
        Me.Label15.TabIndex = 249
        Me.Label15.Tag = "tag_Eletronico_RPM"
        Me.Label15.Text = "R.P.M"
        '
        'txt_Eletronico_RPM
        '
        Me.txt_Eletronico_RPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_RPM.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_RPM.MaxLength = 50
        Me.txt_Eletronico_RPM.Name = "txt_Eletronico_RPM"
        Me.txt_Eletronico_RPM.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_RPM.TabIndex = 244
        Me.txt_Eletronico_RPM.Tag = "tag_Eletronico_RPM"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.Label14)
        Me.Panel19.Controls.Add(Me.txt_Eletronico_Potencia)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 779)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(764, 24)
        Me.Panel19.TabIndex = 305
        Me.Panel19.Tag = "tag_Eletronico_Potencia"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(86, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 249
        Me.Label14.Tag = "tag_Eletronico_Potencia"
        Me.Label14.Text = "Potência"
        '
        'txt_Eletronico_Potencia
        '
        Me.txt_Eletronico_Potencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Potencia.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Potencia.MaxLength = 50
        Me.txt_Eletronico_Potencia.Name = "txt_Eletronico_Potencia"
        Me.txt_Eletronico_Potencia.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Potencia.TabIndex = 244
        Me.txt_Eletronico_Potencia.Tag = "tag_Eletronico_Potencia"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Label11)
        Me.Panel18.Controls.Add(Me.txt_Eletronico_Modelo)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 755)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(764, 24)
        Me.Panel18.TabIndex = 304
        Me.Panel18.Tag = "tag_Eletronico_Modelo"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(93, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 13)
        Me.Label11.TabIndex = 249
        Me.Label11.Tag = "tag_Eletronico_Modelo"
        Me.Label11.Text = "Modelo"
        '
        'txt_Eletronico_Modelo
        '
        Me.txt_Eletronico_Modelo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Modelo.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Modelo.MaxLength = 50
        Me.txt_Eletronico_Modelo.Name = "txt_Eletronico_Modelo"
        Me.txt_Eletronico_Modelo.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Modelo.TabIndex = 244
        Me.txt_Eletronico_Modelo.Tag = "tag_Eletronico_Modelo"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Label2)
        Me.Panel17.Controls.Add(Me.txt_Eletronico_Marca)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 731)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(764, 24)
        Me.Panel17.TabIndex = 303
        Me.Panel17.Tag = "tag_Eletronico_Marca"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(98, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 249
        Me.Label2.Tag = "tag_Eletronico_Marca"
        Me.Label2.Text = "Marca"
        '
        'txt_Eletronico_Marca
        '
        Me.txt_Eletronico_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Eletronico_Marca.Location = New System.Drawing.Point(151, 3)
        Me.txt_Eletronico_Marca.MaxLength = 50
        Me.txt_Eletronico_Marca.Name = "txt_Eletronico_Marca"
        Me.txt_Eletronico_Marca.Size = New System.Drawing.Size(460, 21)
        Me.txt_Eletronico_Marca.TabIndex = 244
        Me.txt_Eletronico_Marca.Tag = "tag_Eletronico_Marca"
        '
        'pnl_Transbordo_Na_Carga
        '
        Me.pnl_Transbordo_Na_Carga.Controls.Add(Me.label_Transbordo_Na_Carga)
        Me.pnl_Transbordo_Na_Carga.Controls.Add(Me.txt_Transbordo_Na_Carga)
        Me.pnl_Transbordo_Na_Carga.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Transbordo_Na_Carga.Location = New System.Drawing.Point(0, 707)
        Me.pnl_Transbordo_Na_Carga.Name = "pnl_Transbordo_Na_Carga"
        Me.pnl_Transbordo_Na_Carga.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Transbordo_Na_Carga.TabIndex = 302
        Me.pnl_Transbordo_Na_Carga.Tag = "tag_Transbordo_Na_Carga"
        '
        'label_Transbordo_Na_Carga
        '
        Me.label_Transbordo_Na_Carga.AutoSize = True
        Me.label_Transbordo_Na_Carga.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Transbordo_Na_Carga.Location = New System.Drawing.Point(25, 6)
        Me.label_Transbordo_Na_Carga.Name = "label_Transbordo_Na_Carga"
        Me.label_Transbordo_Na_Carga.Size = New System.Drawing.Size(109, 13)
        Me.label_Transbordo_Na_Carga.TabIndex = 249
        Me.label_Transbordo_Na_Carga.Tag = "tag_Transbordo_Na_Carga"
        Me.label_Transbordo_Na_Carga.Text = "Transbordo na Carga"
        '
        'txt_Transbordo_Na_Carga
        '
        Me.txt_Transbordo_Na_Carga.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transbordo_Na_Carga.Location = New System.Drawing.Point(151, 3)
        Me.txt_Transbordo_Na_Carga.MaxLength = 8
        Me.txt_Transbordo_Na_Carga.Name = "txt_Transbordo_Na_Carga"
        Me.txt_Transbordo_Na_Carga.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transbordo_Na_Carga.TabIndex = 244
        Me.txt_Transbordo_Na_Carga.Tag = "tag_Transbordo_Na_Carga"
        Me.txt_Transbordo_Na_Carga.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Remocoes
        '
        Me.pnl_Remocoes.Controls.Add(Me.label_Remocoes)
        Me.pnl_Remocoes.Controls.Add(Me.txt_Remocoes)
        Me.pnl_Remocoes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Remocoes.Location = New System.Drawing.Point(0, 683)
        Me.pnl_Remocoes.Name = "pnl_Remocoes"
        Me.pnl_Remocoes.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Remocoes.TabIndex = 301
        Me.pnl_Remocoes.Tag = "tag_Remocoes"
        '
        'label_Remocoes
        '
        Me.label_Remocoes.AutoSize = True
        Me.label_Remocoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Remocoes.Location = New System.Drawing.Point(79, 6)
        Me.label_Remocoes.Name = "label_Remocoes"
        Me.label_Remocoes.Size = New System.Drawing.Size(56, 13)
        Me.label_Remocoes.TabIndex = 249
        Me.label_Remocoes.Tag = "tag_Remocoes"
        Me.label_Remocoes.Text = "Remoções"
        '
        'txt_Remocoes
        '
        Me.txt_Remocoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Remocoes.Location = New System.Drawing.Point(151, 3)
        Me.txt_Remocoes.MaxLength = 8
        Me.txt_Remocoes.Name = "txt_Remocoes"
        Me.txt_Remocoes.Size = New System.Drawing.Size(60, 21)
        Me.txt_Remocoes.TabIndex = 244
        Me.txt_Remocoes.Tag = "tag_Remocoes"
        Me.txt_Remocoes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Armador
        '
        Me.pnl_Armador.Controls.Add(Me.label_Armador)
        Me.pnl_Armador.Controls.Add(Me.txt_Armador)
        Me.pnl_Armador.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Armador.Location = New System.Drawing.Point(0, 659)
        Me.pnl_Armador.Name = "pnl_Armador"
        Me.pnl_Armador.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Armador.TabIndex = 300
        Me.pnl_Armador.Tag = "tag_Armador"
        '
        'label_Armador
        '
        Me.label_Armador.AutoSize = True
        Me.label_Armador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Armador.Location = New System.Drawing.Point(87, 6)
        Me.label_Armador.Name = "label_Armador"
        Me.label_Armador.Size = New System.Drawing.Size(48, 13)
        Me.label_Armador.TabIndex = 249
        Me.label_Armador.Tag = "tag_Armador"
        Me.label_Armador.Text = "Armador"
        '
        'txt_Armador
        '
        Me.txt_Armador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Armador.Location = New System.Drawing.Point(151, 3)
        Me.txt_Armador.MaxLength = 20
        Me.txt_Armador.Name = "txt_Armador"
        Me.txt_Armador.Size = New System.Drawing.Size(286, 21)
        Me.txt_Armador.TabIndex = 244
        Me.txt_Armador.Tag = "tag_Armador"
        '
        'pnl_Armazem_Destimo
        '
        Me.pnl_Armazem_Destimo.Controls.Add(Me.label_Armazem_Destimo)
        Me.pnl_Armazem_Destimo.Controls.Add(Me.txt_Armazem_Destimo)
        Me.pnl_Armazem_Destimo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Armazem_Destimo.Location = New System.Drawing.Point(0, 635)
        Me.pnl_Armazem_Destimo.Name = "pnl_Armazem_Destimo"
        Me.pnl_Armazem_Destimo.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Armazem_Destimo.TabIndex = 299
        Me.pnl_Armazem_Destimo.Tag = "tag_Armazem_Destimo"
        '
        'label_Armazem_Destimo
        '
        Me.label_Armazem_Destimo.AutoSize = True
        Me.label_Armazem_Destimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Armazem_Destimo.Location = New System.Drawing.Point(43, 6)
        Me.label_Armazem_Destimo.Name = "label_Armazem_Destimo"
        Me.label_Armazem_Destimo.Size = New System.Drawing.Size(92, 13)
        Me.label_Armazem_Destimo.TabIndex = 249
        Me.label_Armazem_Destimo.Tag = "tag_Armazem_Destimo"
        Me.label_Armazem_Destimo.Text = "Armazem Destimo"
        '
        'txt_Armazem_Destimo
        '
        Me.txt_Armazem_Destimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Armazem_Destimo.Location = New System.Drawing.Point(151, 3)
        Me.txt_Armazem_Destimo.MaxLength = 20
        Me.txt_Armazem_Destimo.Name = "txt_Armazem_Destimo"
        Me.txt_Armazem_Destimo.Size = New System.Drawing.Size(286, 21)
        Me.txt_Armazem_Destimo.TabIndex = 244
        Me.txt_Armazem_Destimo.Tag = "tag_Armazem_Destimo"
        '
        'pnl_Armazem_Origem
        '
        Me.pnl_Armazem_Origem.Controls.Add(Me.label_Armazem_Origem)
        Me.pnl_Armazem_Origem.Controls.Add(Me.txt_Armazem_Origem)
        Me.pnl_Armazem_Origem.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Armazem_Origem.Location = New System.Drawing.Point(0, 611)
        Me.pnl_Armazem_Origem.Name = "pnl_Armazem_Origem"
        Me.pnl_Armazem_Origem.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Armazem_Origem.TabIndex = 298
        Me.pnl_Armazem_Origem.Tag = "tag_Armazem_Origem"
        '
        'label_Armazem_Origem
        '
        Me.label_Armazem_Origem.AutoSize = True
        Me.label_Armazem_Origem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Armazem_Origem.Location = New System.Drawing.Point(47, 6)
        Me.label_Armazem_Origem.Name = "label_Armazem_Origem"
        Me.label_Armazem_Origem.Size = New System.Drawing.Size(88, 13)
        Me.label_Armazem_Origem.TabIndex = 249
        Me.label_Armazem_Origem.Tag = "tag_Armazem_Origem"
        Me.label_Armazem_Origem.Text = "Armazem Origem"
        '
        'txt_Armazem_Origem
        '
        Me.txt_Armazem_Origem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Armazem_Origem.Location = New System.Drawing.Point(151, 3)
        Me.txt_Armazem_Origem.MaxLength = 20
        Me.txt_Armazem_Origem.Name = "txt_Armazem_Origem"
        Me.txt_Armazem_Origem.Size = New System.Drawing.Size(286, 21)
        Me.txt_Armazem_Origem.TabIndex = 244
        Me.txt_Armazem_Origem.Tag = "tag_Armazem_Origem"
        '
        'pnl_Peso
        '
        Me.pnl_Peso.Controls.Add(Me.label_Peso)
        Me.pnl_Peso.Controls.Add(Me.txt_Peso)
        Me.pnl_Peso.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Peso.Location = New System.Drawing.Point(0, 587)
        Me.pnl_Peso.Name = "pnl_Peso"
        Me.pnl_Peso.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Peso.TabIndex = 297
        Me.pnl_Peso.Tag = "tag_Peso"
        '
        'label_Peso
        '
        Me.label_Peso.AutoSize = True
        Me.label_Peso.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Peso.Location = New System.Drawing.Point(105, 6)
        Me.label_Peso.Name = "label_Peso"
        Me.label_Peso.Size = New System.Drawing.Size(30, 13)
        Me.label_Peso.TabIndex = 249
        Me.label_Peso.Tag = "tag_Peso"
        Me.label_Peso.Text = "Peso"
        '
        'txt_Peso
        '
        Me.txt_Peso.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Peso.Location = New System.Drawing.Point(151, 3)
        Me.txt_Peso.MaxLength = 15
        Me.txt_Peso.Name = "txt_Peso"
        Me.txt_Peso.Size = New System.Drawing.Size(125, 21)
        Me.txt_Peso.TabIndex = 244
        Me.txt_Peso.Tag = "tag_Peso"
        Me.txt_Peso.Text = "0,000"
        Me.txt_Peso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_Nr_Qtd_Pesagem
        '
        Me.pnl_Nr_Qtd_Pesagem.Controls.Add(Me.label_Nr_Qtd_Pesagem)
        Me.pnl_Nr_Qtd_Pesagem.Controls.Add(Me.txt_Nr_Qtd_Pesagem)
        Me.pnl_Nr_Qtd_Pesagem.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Nr_Qtd_Pesagem.Location = New System.Drawing.Point(0, 563)
        Me.pnl_Nr_Qtd_Pesagem.Name = "pnl_Nr_Qtd_Pesagem"
        Me.pnl_Nr_Qtd_Pesagem.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Nr_Qtd_Pesagem.TabIndex = 296
        Me.pnl_Nr_Qtd_Pesagem.Tag = "tag_Nr_Qtd_Pesagem"
        '
        'label_Nr_Qtd_Pesagem
        '
        Me.label_Nr_Qtd_Pesagem.AutoSize = True
        Me.label_Nr_Qtd_Pesagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Nr_Qtd_Pesagem.Location = New System.Drawing.Point(10, 6)
        Me.label_Nr_Qtd_Pesagem.Name = "label_Nr_Qtd_Pesagem"
        Me.label_Nr_Qtd_Pesagem.Size = New System.Drawing.Size(124, 13)
        Me.label_Nr_Qtd_Pesagem.TabIndex = 249
        Me.label_Nr_Qtd_Pesagem.Tag = "tag_Nr_Qtd_Pesagem"
        Me.label_Nr_Qtd_Pesagem.Text = "Quantidade de Pesagem"
        '
        'txt_Nr_Qtd_Pesagem
        '
        Me.txt_Nr_Qtd_Pesagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nr_Qtd_Pesagem.Location = New System.Drawing.Point(151, 3)
        Me.txt_Nr_Qtd_Pesagem.MaxLength = 8
        Me.txt_Nr_Qtd_Pesagem.Name = "txt_Nr_Qtd_Pesagem"
        Me.txt_Nr_Qtd_Pesagem.Size = New System.Drawing.Size(60, 21)
        Me.txt_Nr_Qtd_Pesagem.TabIndex = 244
        Me.txt_Nr_Qtd_Pesagem.Tag = "tag_Nr_Qtd_Pesagem"
        Me.txt_Nr_Qtd_Pesagem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Hr_Desatracacao
        '
        Me.pnl_Hr_Desatracacao.Controls.Add(Me.label_Hr_Desatracacao)
        Me.pnl_Hr_Desatracacao.Controls.Add(Me.txt_Hr_Desatracacao)
        Me.pnl_Hr_Desatracacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Hr_Desatracacao.Location = New System.Drawing.Point(0, 539)
        Me.pnl_Hr_Desatracacao.Name = "pnl_Hr_Desatracacao"
        Me.pnl_Hr_Desatracacao.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Hr_Desatracacao.TabIndex = 295
        Me.pnl_Hr_Desatracacao.Tag = "tag_Hr_Desatracacao"
        '
        'label_Hr_Desatracacao
        '
        Me.label_Hr_Desatracacao.AutoSize = True
        Me.label_Hr_Desatracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Hr_Desatracacao.Location = New System.Drawing.Point(36, 6)
        Me.label_Hr_Desatracacao.Name = "label_Hr_Desatracacao"
        Me.label_Hr_Desatracacao.Size = New System.Drawing.Size(99, 13)
        Me.label_Hr_Desatracacao.TabIndex = 249
        Me.label_Hr_Desatracacao.Tag = "tag_Hr_Desatracacao"
        Me.label_Hr_Desatracacao.Text = "Hora Desatracação"
        '
        'txt_Hr_Desatracacao
        '
        Me.txt_Hr_Desatracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hr_Desatracacao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Hr_Desatracacao.MaxLength = 6
        Me.txt_Hr_Desatracacao.Name = "txt_Hr_Desatracacao"
        Me.txt_Hr_Desatracacao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hr_Desatracacao.TabIndex = 244
        Me.txt_Hr_Desatracacao.Tag = "tag_Hr_Desatracacao"
        Me.txt_Hr_Desatracacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Dt_Desatracacao
        '
        Me.pnl_Dt_Desatracacao.Controls.Add(Me.label_Dt_Desatracacao)
        Me.pnl_Dt_Desatracacao.Controls.Add(Me.txt_Dt_Desatracacao)
        Me.pnl_Dt_Desatracacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Dt_Desatracacao.Location = New System.Drawing.Point(0, 515)
        Me.pnl_Dt_Desatracacao.Name = "pnl_Dt_Desatracacao"
        Me.pnl_Dt_Desatracacao.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Dt_Desatracacao.TabIndex = 294
        Me.pnl_Dt_Desatracacao.Tag = "tag_Dt_Desatracacao"
        '
        'label_Dt_Desatracacao
        '
        Me.label_Dt_Desatracacao.AutoSize = True
        Me.label_Dt_Desatracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Dt_Desatracacao.Location = New System.Drawing.Point(36, 6)
        Me.label_Dt_Desatracacao.Name = "label_Dt_Desatracacao"
        Me.label_Dt_Desatracacao.Size = New System.Drawing.Size(99, 13)
        Me.label_Dt_Desatracacao.TabIndex = 249
        Me.label_Dt_Desatracacao.Tag = "tag_Dt_Desatracacao"
        Me.label_Dt_Desatracacao.Text = "Data Desatracação"
        '
        'txt_Dt_Desatracacao
        '
        Me.txt_Dt_Desatracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Dt_Desatracacao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Dt_Desatracacao.MaxLength = 8
        Me.txt_Dt_Desatracacao.Name = "txt_Dt_Desatracacao"
        Me.txt_Dt_Desatracacao.Size = New System.Drawing.Size(86, 21)
        Me.txt_Dt_Desatracacao.TabIndex = 244
        Me.txt_Dt_Desatracacao.Tag = "tag_Dt_Desatracacao"
        Me.txt_Dt_Desatracacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Hr_Atracacao
        '
        Me.pnl_Hr_Atracacao.Controls.Add(Me.label_Hr_Atracacao)
        Me.pnl_Hr_Atracacao.Controls.Add(Me.txt_Hr_Atracacao)
        Me.pnl_Hr_Atracacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Hr_Atracacao.Location = New System.Drawing.Point(0, 491)
        Me.pnl_Hr_Atracacao.Name = "pnl_Hr_Atracacao"
        Me.pnl_Hr_Atracacao.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Hr_Atracacao.TabIndex = 293
        Me.pnl_Hr_Atracacao.Tag = "tag_Hr_Atracacao"
        '
        'label_Hr_Atracacao
        '
        Me.label_Hr_Atracacao.AutoSize = True
        Me.label_Hr_Atracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Hr_Atracacao.Location = New System.Drawing.Point(53, 6)
        Me.label_Hr_Atracacao.Name = "label_Hr_Atracacao"
        Me.label_Hr_Atracacao.Size = New System.Drawing.Size(82, 13)
        Me.label_Hr_Atracacao.TabIndex = 249
        Me.label_Hr_Atracacao.Tag = "tag_Hr_Atracacao"
        Me.label_Hr_Atracacao.Text = "Hora Atracação"
        '
        'txt_Hr_Atracacao
        '
        Me.txt_Hr_Atracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hr_Atracacao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Hr_Atracacao.MaxLength = 6
        Me.txt_Hr_Atracacao.Name = "txt_Hr_Atracacao"
        Me.txt_Hr_Atracacao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hr_Atracacao.TabIndex = 244
        Me.txt_Hr_Atracacao.Tag = "tag_Hr_Atracacao"
        Me.txt_Hr_Atracacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Dt_Atracacao
        '
        Me.pnl_Dt_Atracacao.Controls.Add(Me.label_Dt_Atracacao)
        Me.pnl_Dt_Atracacao.Controls.Add(Me.txt_Dt_Atracacao)
        Me.pnl_Dt_Atracacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Dt_Atracacao.Location = New System.Drawing.Point(0, 467)
        Me.pnl_Dt_Atracacao.Name = "pnl_Dt_Atracacao"
        Me.pnl_Dt_Atracacao.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Dt_Atracacao.TabIndex = 292
        Me.pnl_Dt_Atracacao.Tag = "tag_Dt_Atracacao"
        '
        'label_Dt_Atracacao
        '
        Me.label_Dt_Atracacao.AutoSize = True
        Me.label_Dt_Atracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Dt_Atracacao.Location = New System.Drawing.Point(53, 6)
        Me.label_Dt_Atracacao.Name = "label_Dt_Atracacao"
        Me.label_Dt_Atracacao.Size = New System.Drawing.Size(82, 13)
        Me.label_Dt_Atracacao.TabIndex = 249
        Me.label_Dt_Atracacao.Tag = "tag_Dt_Atracacao"
        Me.label_Dt_Atracacao.Text = "Data Atracação"
        '
        'txt_Dt_Atracacao
        '
        Me.txt_Dt_Atracacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Dt_Atracacao.Location = New System.Drawing.Point(151, 3)
        Me.txt_Dt_Atracacao.MaxLength = 8
        Me.txt_Dt_Atracacao.Name = "txt_Dt_Atracacao"
        Me.txt_Dt_Atracacao.Size = New System.Drawing.Size(85, 21)
        Me.txt_Dt_Atracacao.TabIndex = 244
        Me.txt_Dt_Atracacao.Tag = "tag_Dt_Atracacao"
        Me.txt_Dt_Atracacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Hr_Chegada
        '
        Me.pnl_Hr_Chegada.Controls.Add(Me.label_Hr_Chegada)
        Me.pnl_Hr_Chegada.Controls.Add(Me.txt_Hr_Chegada)
        Me.pnl_Hr_Chegada.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Hr_Chegada.Location = New System.Drawing.Point(0, 443)
        Me.pnl_Hr_Chegada.Name = "pnl_Hr_Chegada"
        Me.pnl_Hr_Chegada.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Hr_Chegada.TabIndex = 291
        Me.pnl_Hr_Chegada.Tag = "tag_Hr_Chegada"
        '
        'label_Hr_Chegada
        '
        Me.label_Hr_Chegada.AutoSize = True
        Me.label_Hr_Chegada.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Hr_Chegada.Location = New System.Drawing.Point(59, 6)
        Me.label_Hr_Chegada.Name = "label_Hr_Chegada"
        Me.label_Hr_Chegada.Size = New System.Drawing.Size(76, 13)
        Me.label_Hr_Chegada.TabIndex = 249
        Me.label_Hr_Chegada.Tag = "tag_Hr_Chegada"
        Me.label_Hr_Chegada.Text = "Hora Chegada"
        '
        'txt_Hr_Chegada
        '
        Me.txt_Hr_Chegada.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hr_Chegada.Location = New System.Drawing.Point(151, 3)
        Me.txt_Hr_Chegada.MaxLength = 6
        Me.txt_Hr_Chegada.Name = "txt_Hr_Chegada"
        Me.txt_Hr_Chegada.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hr_Chegada.TabIndex = 244
        Me.txt_Hr_Chegada.Tag = "tag_Hr_Chegada"
        Me.txt_Hr_Chegada.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Calado_Saida
        '
        Me.pnl_Calado_Saida.Controls.Add(Me.label_Calado_Saida)
        Me.pnl_Calado_Saida.Controls.Add(Me.txt_Calado_Saida)
        Me.pnl_Calado_Saida.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Calado_Saida.Location = New System.Drawing.Point(0, 419)
        Me.pnl_Calado_Saida.Name = "pnl_Calado_Saida"
        Me.pnl_Calado_Saida.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Calado_Saida.TabIndex = 290
        Me.pnl_Calado_Saida.Tag = "tag_Calado_Saida"
        '
        'label_Calado_Saida
        '
        Me.label_Calado_Saida.AutoSize = True
        Me.label_Calado_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Calado_Saida.Location = New System.Drawing.Point(66, 6)
        Me.label_Calado_Saida.Name = "label_Calado_Saida"
        Me.label_Calado_Saida.Size = New System.Drawing.Size(69, 13)
        Me.label_Calado_Saida.TabIndex = 249
        Me.label_Calado_Saida.Tag = "tag_Calado_Saida"
        Me.label_Calado_Saida.Text = "Calado Saída"
        '
        'txt_Calado_Saida
        '
        Me.txt_Calado_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Calado_Saida.Location = New System.Drawing.Point(151, 3)
        Me.txt_Calado_Saida.MaxLength = 20
        Me.txt_Calado_Saida.Name = "txt_Calado_Saida"
        Me.txt_Calado_Saida.Size = New System.Drawing.Size(286, 21)
        Me.txt_Calado_Saida.TabIndex = 244
        Me.txt_Calado_Saida.Tag = "tag_Calado_Saida"
        '
        'pnl_Calado_Chegada
        '
        Me.pnl_Calado_Chegada.Controls.Add(Me.label_Obra)
        Me.pnl_Calado_Chegada.Controls.Add(Me.txt_Calado_Chegada)
        Me.pnl_Calado_Chegada.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Calado_Chegada.Location = New System.Drawing.Point(0, 395)
        Me.pnl_Calado_Chegada.Name = "pnl_Calado_Chegada"
        Me.pnl_Calado_Chegada.Size = New System.Drawing.Size(764, 24)
        Me.pnl_Calado_Chegada.TabIndex = 289
        Me.pnl_Calado_Chegada.Tag = "tag_Calado_Chegada"
        '
        'label_Obra
        '
        Me.label_Obra.AutoSize = True
        Me.label_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_Obra.Location = New System.Drawing.Point(49, 6)
        Me.label_Obra.Name = "label_Obra"
        Me.label_Obra.Size = New System.Drawing.Size(86, 13)
        Me.label_Obra.TabIndex = 248
        Me.label_Obra.Tag = "tag_Calado_Chegada"
        Me.label_Obra.Text = "Calado Chegada"
        '
        'txt_Calado_Chegada
        '
        Me.txt_Calado_Chegada.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Calado_Chegada.Location = New System.Drawing.Point(151, 3)
        Me.txt_Calado_Chegada.MaxLength = 20
        Me.txt_Calado_Chegada.Name = "txt_Calado_Chegada"
        Me.txt_Calado_Chegada.Size = New System.Drawing.Size(286, 21)
        Me.txt_Calado_Chegada.TabIndex = 244
        Me.txt_Calado_Chegada.Tag = "tag_Calado_Chegada"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txt_HrEntrega)
        Me.Panel15.Controls.Add(Me.Label38)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 371)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(764, 24)
        Me.Panel15.TabIndex = 14
        Me.Panel15.Tag = "tag_hrentrega"
        '
        'txt_HrEntrega
        '
        Me.txt_HrEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_HrEntrega.Location = New System.Drawing.Point(151, 2)
        Me.txt_HrEntrega.MaxLength = 8
        Me.txt_HrEntrega.Name = "txt_HrEntrega"
        Me.txt_HrEntrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_HrEntrega.TabIndex = 263
        Me.txt_HrEntrega.Tag = "tag_hrentrega"
        Me.txt_HrEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(64, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(71, 13)
        Me.Label38.TabIndex = 264
        Me.Label38.Tag = "tag_hrentrega"
        Me.Label38.Text = "Hora Entrega"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.txt_DtEntrega)
        Me.Panel14.Controls.Add(Me.Label6)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 347)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(764, 24)
        Me.Panel14.TabIndex = 13
        Me.Panel14.Tag = ""
        '
        'txt_DtEntrega
        '
        Me.txt_DtEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEntrega.Location = New System.Drawing.Point(151, 2)
        Me.txt_DtEntrega.MaxLength = 10
        Me.txt_DtEntrega.Name = "txt_DtEntrega"
        Me.txt_DtEntrega.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEntrega.TabIndex = 262
        Me.txt_DtEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(54, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 263
        Me.Label6.Text = "Data Entrega"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.txt_Hora_Inicio)
        Me.Panel13.Controls.Add(Me.Label13)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 323)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(764, 24)
        Me.Panel13.TabIndex = 12
        Me.Panel13.Tag = "tag_hora_saida"
        '
        'txt_Hora_Inicio
        '
        Me.txt_Hora_Inicio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Inicio.Location = New System.Drawing.Point(151, 2)
        Me.txt_Hora_Inicio.Name = "txt_Hora_Inicio"
        Me.txt_Hora_Inicio.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Inicio.TabIndex = 270
        Me.txt_Hora_Inicio.Tag = "tag_hora_saida"
        Me.txt_Hora_Inicio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(77, 6)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 13)
        Me.Label13.TabIndex = 271
        Me.Label13.Tag = "tag_hora_saida"
        Me.Label13.Text = "Hora Início"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.Label23)
        Me.Panel12.Controls.Add(Me.txt_DtGarantia)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 299)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(764, 24)
        Me.Panel12.TabIndex = 11
        Me.Panel12.Tag = "tag_dtGarantia"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(61, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(74, 13)
        Me.Label23.TabIndex = 262
        Me.Label23.Tag = "tag_dtGarantia"
        Me.Label23.Text = "Data Garantia"
        '
        'txt_DtGarantia
        '
        Me.txt_DtGarantia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtGarantia.Location = New System.Drawing.Point(151, 2)
        Me.txt_DtGarantia.MaxLength = 10
        Me.txt_DtGarantia.Name = "txt_DtGarantia"
        Me.txt_DtGarantia.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtGarantia.TabIndex = 261
        Me.txt_DtGarantia.Tag = "tag_dtGarantia"
        Me.txt_DtGarantia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.txt_Quilometragem)
        Me.Panel11.Controls.Add(Me.Label30)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 275)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(764, 24)
        Me.Panel11.TabIndex = 10
        Me.Panel11.Tag = "tag_Quilometragem"
        '
        'txt_Quilometragem
        '
        Me.txt_Quilometragem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Quilometragem.Location = New System.Drawing.Point(151, 2)
        Me.txt_Quilometragem.Name = "txt_Quilometragem"
        Me.txt_Quilometragem.Size = New System.Drawing.Size(86, 21)
        Me.txt_Quilometragem.TabIndex = 269
        Me.txt_Quilometragem.Tag = "tag_Quilometragem"
        Me.txt_Quilometragem.Text = "0,00"
        Me.txt_Quilometragem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(38, 6)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(97, 13)
        Me.Label30.TabIndex = 270
        Me.Label30.Tag = "tag_Quilometragem"
        Me.Label30.Text = "Quilometragem/KM"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.txt_NrRenavam)
        Me.Panel10.Controls.Add(Me.Label9)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 251)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(764, 24)
        Me.Panel10.TabIndex = 9
        Me.Panel10.Tag = "tag_nrrenavam"
        '
        'txt_NrRenavam
        '
        Me.txt_NrRenavam.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrRenavam.Location = New System.Drawing.Point(151, 2)
        Me.txt_NrRenavam.MaxLength = 50
        Me.txt_NrRenavam.Name = "txt_NrRenavam"
        Me.txt_NrRenavam.Size = New System.Drawing.Size(125, 21)
        Me.txt_NrRenavam.TabIndex = 268
        Me.txt_NrRenavam.Tag = "tag_nrrenavam"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(83, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 13)
        Me.Label9.TabIndex = 269
        Me.Label9.Tag = "tag_nrrenavam"
        Me.Label9.Text = "Renavam"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.txt_NrPlaca)
        Me.Panel9.Controls.Add(Me.Label5)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 227)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(764, 24)
        Me.Panel9.TabIndex = 8
        Me.Panel9.Tag = "tag_nrplaca"
        '
        'txt_NrPlaca
        '
        Me.txt_NrPlaca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPlaca.Location = New System.Drawing.Point(151, 2)
        Me.txt_NrPlaca.MaxLength = 7
        Me.txt_NrPlaca.Name = "txt_NrPlaca"
        Me.txt_NrPlaca.Size = New System.Drawing.Size(83, 21)
        Me.txt_NrPlaca.TabIndex = 267
        Me.txt_NrPlaca.Tag = "tag_nrplaca"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(103, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 268
        Me.Label5.Tag = "tag_nrplaca"
        Me.Label5.Text = "Placa"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.txt_Ano_Modelo)
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 203)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(764, 24)
        Me.Panel8.TabIndex = 7
        Me.Panel8.Tag = "tag_ano_modelo"
        '
        'txt_Ano_Modelo
        '
        Me.txt_Ano_Modelo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ano_Modelo.Location = New System.Drawing.Point(151, 2)
        Me.txt_Ano_Modelo.MaxLength = 4
        Me.txt_Ano_Modelo.Name = "txt_Ano_Modelo"
        Me.txt_Ano_Modelo.Size = New System.Drawing.Size(83, 21)
        Me.txt_Ano_Modelo.TabIndex = 266
        Me.txt_Ano_Modelo.Tag = "tag_ano_modelo"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(72, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 267
        Me.Label8.Tag = "tag_ano_modelo"
        Me.Label8.Text = "Ano Modelo"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.txt_Ano_Fabricacao)
        Me.Panel7.Controls.Add(Me.Label4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 179)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(764, 24)
        Me.Panel7.TabIndex = 6
        Me.Panel7.Tag = "tag_ano_Fabricacao"
        '
        'txt_Ano_Fabricacao
        '
        Me.txt_Ano_Fabricacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ano_Fabricacao.Location = New System.Drawing.Point(151, 2)
        Me.txt_Ano_Fabricacao.MaxLength = 4
        Me.txt_Ano_Fabricacao.Name = "txt_Ano_Fabricacao"
        Me.txt_Ano_Fabricacao.Size = New System.Drawing.Size(83, 21)
        Me.txt_Ano_Fabricacao.TabIndex = 265
        Me.txt_Ano_Fabricacao.Tag = "tag_ano_Fabricacao"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(54, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 266
        Me.Label4.Tag = "tag_ano_Fabricacao"
        Me.Label4.Text = "Ano Fabricação"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label22)
        Me.Panel6.Controls.Add(Me.txt_NrSerie)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 155)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(764, 24)
        Me.Panel6.TabIndex = 5
        Me.Panel6.Tag = "tag_nrserie"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(64, 6)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(71, 13)
        Me.Label22.TabIndex = 261
        Me.Label22.Tag = "tag_nrserie"
        Me.Label22.Text = "Numero Serie"
        '
        'txt_NrSerie
        '
        Me.txt_NrSerie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrSerie.Location = New System.Drawing.Point(151, 2)
        Me.txt_NrSerie.MaxLength = 50
        Me.txt_NrSerie.Name = "txt_NrSerie"
        Me.txt_NrSerie.Size = New System.Drawing.Size(125, 21)
        Me.txt_NrSerie.TabIndex = 260
        Me.txt_NrSerie.Tag = "tag_nrserie"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btn_Modelo)
        Me.Panel4.Controls.Add(Me.lbl_Modelo)
        Me.Panel4.Controls.Add(Me.txt_Modelo)
        Me.Panel4.Controls.Add(Me.Label21)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 131)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(764, 24)
        Me.Panel4.TabIndex = 4
        Me.Panel4.Tag = "tag_modelo"
        '
        'btn_Modelo
        '
        Me.btn_Modelo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Modelo.Location = New System.Drawing.Point(211, 1)
        Me.btn_Modelo.Name = "btn_Modelo"
        Me.btn_Modelo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Modelo.TabIndex = 260
        Me.btn_Modelo.TabStop = False
        Me.btn_Modelo.Tag = "tag_modelo"
        Me.btn_Modelo.Text = "..."
        Me.btn_Modelo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Modelo.UseVisualStyleBackColor = True
        '
        'lbl_Modelo
        '
        Me.lbl_Modelo.AutoSize = True
        Me.lbl_Modelo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Modelo.Location = New System.Drawing.Point(238, 6)
        Me.lbl_Modelo.Name = "lbl_Modelo"
        Me.lbl_Modelo.Size = New System.Drawing.Size(53, 13)
        Me.lbl_Modelo.TabIndex = 261
        Me.lbl_Modelo.Text = "MODELO"
        '
        'txt_Modelo
        '
        Me.txt_Modelo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Modelo.Location = New System.Drawing.Point(151, 2)
        Me.txt_Modelo.MaxLength = 9
        Me.txt_Modelo.Name = "txt_Modelo"
        Me.txt_Modelo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Modelo.TabIndex = 259
        Me.txt_Modelo.Tag = "tag_modelo"
        Me.txt_Modelo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(94, 6)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(41, 13)
        Me.Label21.TabIndex = 262
        Me.Label21.Tag = "tag_modelo"
        Me.Label21.Text = "Modelo"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btn_Marca)
        Me.Panel3.Controls.Add(Me.lbl_Marca)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.txt_Marca)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 107)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(764, 24)
        Me.Panel3.TabIndex = 3
        Me.Panel3.Tag = "tag_marca"
        '
        'btn_Marca
        '
        Me.btn_Marca.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Marca.Location = New System.Drawing.Point(211, 1)
        Me.btn_Marca.Name = "btn_Marca"
        Me.btn_Marca.Size = New System.Drawing.Size(25, 23)
        Me.btn_Marca.TabIndex = 257
        Me.btn_Marca.TabStop = False
        Me.btn_Marca.Tag = "tag_marca"
        Me.btn_Marca.Text = "..."
        Me.btn_Marca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Marca.UseVisualStyleBackColor = True
        '
        'lbl_Marca
        '
        Me.lbl_Marca.AutoSize = True
        Me.lbl_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Marca.Location = New System.Drawing.Point(238, 6)
        Me.lbl_Marca.Name = "lbl_Marca"
        Me.lbl_Marca.Size = New System.Drawing.Size(48, 13)
        Me.lbl_Marca.TabIndex = 258
        Me.lbl_Marca.Text = "MARCA"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(99, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(36, 13)
        Me.Label16.TabIndex = 259
        Me.Label16.Tag = "tag_marca"
        Me.Label16.Text = "Marca"
        '
        'txt_Marca
        '
        Me.txt_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Marca.Location = New System.Drawing.Point(151, 2)
        Me.txt_Marca.MaxLength = 9
        Me.txt_Marca.Name = "txt_Marca"
        Me.txt_Marca.Size = New System.Drawing.Size(60, 21)
        Me.txt_Marca.TabIndex = 256
        Me.txt_Marca.Tag = "tag_marca"
        Me.txt_Marca.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txt_Veiculo)
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Controls.Add(Me.btn_Veiculo)
        Me.Panel2.Controls.Add(Me.lbl_Veiculo)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 83)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(764, 24)
        Me.Panel2.TabIndex = 2
        Me.Panel2.Tag = "tag_veiculo"
        '
        'txt_Veiculo
        '
        Me.txt_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Veiculo.Location = New System.Drawing.Point(151, 2)
        Me.txt_Veiculo.Name = "txt_Veiculo"
        Me.txt_Veiculo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Veiculo.TabIndex = 271
        Me.txt_Veiculo.Tag = "tag_veiculo"
        Me.txt_Veiculo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(95, 6)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(40, 13)
        Me.Label32.TabIndex = 274
        Me.Label32.Tag = "tag_veiculo"
        Me.Label32.Text = "Veículo"
        '
        'btn_Veiculo
        '
        Me.btn_Veiculo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Veiculo.Location = New System.Drawing.Point(211, 1)
        Me.btn_Veiculo.Name = "btn_Veiculo"
        Me.btn_Veiculo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Veiculo.TabIndex = 272
        Me.btn_Veiculo.TabStop = False
        Me.btn_Veiculo.Tag = "tag_veiculo"
        Me.btn_Veiculo.Text = "..."
        Me.btn_Veiculo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Veiculo.UseVisualStyleBackColor = True
        '
        'lbl_Veiculo
        '
        Me.lbl_Veiculo.AutoSize = True
        Me.lbl_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Veiculo.Location = New System.Drawing.Point(238, 5)
        Me.lbl_Veiculo.Name = "lbl_Veiculo"
        Me.lbl_Veiculo.Size = New System.Drawing.Size(54, 13)
        Me.lbl_Veiculo.TabIndex = 273
        Me.lbl_Veiculo.Text = "VEICULO"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.btn_Equipamento)
        Me.Panel1.Controls.Add(Me.txt_Equipamento)
        Me.Panel1.Controls.Add(Me.lbl_Equipamento)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 59)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(764, 24)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Tag = ""
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(54, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 258
        Me.Label10.Tag = ""
        Me.Label10.Text = "Equipamento"
        '
        'btn_Equipamento
        '
        Me.btn_Equipamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Equipamento.Location = New System.Drawing.Point(211, 1)
        Me.btn_Equipamento.Name = "btn_Equipamento"
        Me.btn_Equipamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Equipamento.TabIndex = 256
        Me.btn_Equipamento.TabStop = False
        Me.btn_Equipamento.Tag = ""
        Me.btn_Equipamento.Text = "..."
        Me.btn_Equipamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Equipamento.UseVisualStyleBackColor = True
        '
        'txt_Equipamento
        '
        Me.txt_Equipamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Equipamento.Location = New System.Drawing.Point(151, 2)
        Me.txt_Equipamento.MaxLength = 9
        Me.txt_Equipamento.Name = "txt_Equipamento"
        Me.txt_Equipamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Equipamento.TabIndex = 255
        Me.txt_Equipamento.Tag = ""
        Me.txt_Equipamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Equipamento
        '
        Me.lbl_Equipamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Equipamento.Location = New System.Drawing.Point(238, 2)
        Me.lbl_Equipamento.Name = "lbl_Equipamento"
        Me.lbl_Equipamento.Size = New System.Drawing.Size(543, 21)
        Me.lbl_Equipamento.TabIndex = 257
        Me.lbl_Equipamento.Tag = ""
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ed_Item)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 35)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(764, 24)
        Me.Panel5.TabIndex = 0
        Me.Panel5.Tag = ""
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(151, 2)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 30
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(100, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Item"
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 13)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(764, 22)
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
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(155, 13)
        Me.Label12.TabIndex = 273
        Me.Label12.Text = "Lançamento dos Equipamentos"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 826)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(781, 22)
        Me.StatusStrip1.TabIndex = 84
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
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_EQUIPAMENTO, Me.DS_EQUIPAMENTO, Me.NR_PLACA, Me.DT_ENTREGA, Me.CD_ID})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 547)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(781, 279)
        Me.dgv_Detalhamento.TabIndex = 85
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
        'CD_EQUIPAMENTO
        '
        Me.CD_EQUIPAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_EQUIPAMENTO.DataPropertyName = "CD_EQUIPAMENTO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_EQUIPAMENTO.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_EQUIPAMENTO.HeaderText = "Cód."
        Me.CD_EQUIPAMENTO.Name = "CD_EQUIPAMENTO"
        Me.CD_EQUIPAMENTO.Width = 40
        '
        'DS_EQUIPAMENTO
        '
        Me.DS_EQUIPAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_EQUIPAMENTO.DataPropertyName = "DS_EQUIPAMENTO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_EQUIPAMENTO.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_EQUIPAMENTO.FillWeight = 129.813!
        Me.DS_EQUIPAMENTO.HeaderText = "Equipamento"
        Me.DS_EQUIPAMENTO.Name = "DS_EQUIPAMENTO"
        '
        'NR_PLACA
        '
        Me.NR_PLACA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PLACA.DataPropertyName = "NR_PLACA"
        Me.NR_PLACA.HeaderText = "Placa"
        Me.NR_PLACA.Name = "NR_PLACA"
        Me.NR_PLACA.Width = 85
        '
        'DT_ENTREGA
        '
        Me.DT_ENTREGA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_ENTREGA.DataPropertyName = "DT_ENTREGA"
        Me.DT_ENTREGA.HeaderText = "Dt. Entrega"
        Me.DT_ENTREGA.Name = "DT_ENTREGA"
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 63
        '
        'frm_Ordem_Servico_Equipamentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 848)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Ordem_Servico_Equipamentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Lançamento Ordem de Serviço Equipamentos"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.pnl_Transbordo_Na_Carga.ResumeLayout(False)
        Me.pnl_Transbordo_Na_Carga.PerformLayout()
        Me.pnl_Remocoes.ResumeLayout(False)
        Me.pnl_Remocoes.PerformLayout()
        Me.pnl_Armador.ResumeLayout(False)
        Me.pnl_Armador.PerformLayout()
        Me.pnl_Armazem_Destimo.ResumeLayout(False)
        Me.pnl_Armazem_Destimo.PerformLayout()
        Me.pnl_Armazem_Origem.ResumeLayout(False)
        Me.pnl_Armazem_Origem.PerformLayout()
        Me.pnl_Peso.ResumeLayout(False)
        Me.pnl_Peso.PerformLayout()
        Me.pnl_Nr_Qtd_Pesagem.ResumeLayout(False)
        Me.pnl_Nr_Qtd_Pesagem.PerformLayout()
        Me.pnl_Hr_Desatracacao.ResumeLayout(False)
        Me.pnl_Hr_Desatracacao.PerformLayout()
        Me.pnl_Dt_Desatracacao.ResumeLayout(False)
        Me.pnl_Dt_Desatracacao.PerformLayout()
        Me.pnl_Hr_Atracacao.ResumeLayout(False)
        Me.pnl_Hr_Atracacao.PerformLayout()
        Me.pnl_Dt_Atracacao.ResumeLayout(False)
        Me.pnl_Dt_Atracacao.PerformLayout()
        Me.pnl_Hr_Chegada.ResumeLayout(False)
        Me.pnl_Hr_Chegada.PerformLayout()
        Me.pnl_Calado_Saida.ResumeLayout(False)
        Me.pnl_Calado_Saida.PerformLayout()
        Me.pnl_Calado_Chegada.ResumeLayout(False)
        Me.pnl_Calado_Chegada.PerformLayout()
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
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
