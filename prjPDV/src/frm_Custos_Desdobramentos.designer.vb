Partial Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Custos_Desdobramentos))
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Pesquisa_Lancamentos = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Pesq_NotasDeEntrada = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pesq_NotasDeVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pesq_ContasPagar = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pesq_ContasReceber = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pesq_CaixaDiario = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pesq_Transferencias = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ed_Usuario = New System.Windows.Forms.TextBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Lancamento = New System.Windows.Forms.TextBox()
        Me.ed_DtEmissao = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Entidade = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Conta_Gerencial = New System.Windows.Forms.Label()
        Me.btn_Conta_Gerencial = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txt_Conta_Gerencial = New System.Windows.Forms.TextBox()
        Me.txt_DtPagamento = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ed_DtCompetencia = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_DtLancamento = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_VlCusto = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_NrPercentual = New System.Windows.Forms.TextBox()
        Me.lbl_Centro_Custo = New System.Windows.Forms.Label()
        Me.btn_Centro_Custo = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Centro_Custo = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Desdobrado = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_TotalQuantidade = New System.Windows.Forms.TextBox()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CENTRO_CUSTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CENTRO_CUSTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_COMPETENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_GerarDesdobramentoOrigem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.Loading, Me.btn_Pesquisa_Lancamentos})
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
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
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
        'Loading
        '
        Me.Loading.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Loading.LoadingCircleControl.AccessibleName = "Loading"
        Me.Loading.LoadingCircleControl.Active = False
        Me.Loading.LoadingCircleControl.Color = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Loading.LoadingCircleControl.InnerCircleRadius = 8
        Me.Loading.LoadingCircleControl.Location = New System.Drawing.Point(754, 1)
        Me.Loading.LoadingCircleControl.Name = "Loading"
        Me.Loading.LoadingCircleControl.NumberSpoke = 24
        Me.Loading.LoadingCircleControl.OuterCircleRadius = 9
        Me.Loading.LoadingCircleControl.RotationSpeed = 100
        Me.Loading.LoadingCircleControl.Size = New System.Drawing.Size(26, 22)
        Me.Loading.LoadingCircleControl.SpokeThickness = 4
        Me.Loading.LoadingCircleControl.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.IE7
        Me.Loading.LoadingCircleControl.TabIndex = 1
        Me.Loading.LoadingCircleControl.Text = "Aguarde Carregando..."
        Me.Loading.Name = "Loading"
        Me.Loading.Size = New System.Drawing.Size(26, 22)
        Me.Loading.Text = "Aguarde Carregando..."
        Me.Loading.Visible = False
        '
        'btn_Pesquisa_Lancamentos
        '
        Me.btn_Pesquisa_Lancamentos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisa_Lancamentos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Pesq_NotasDeEntrada, Me.btn_Pesq_NotasDeVenda, Me.btn_Pesq_ContasPagar, Me.btn_Pesq_ContasReceber, Me.btn_Pesq_CaixaDiario, Me.btn_Pesq_Transferencias, Me.ToolStripSeparator1, Me.btn_GerarDesdobramentoOrigem})
        Me.btn_Pesquisa_Lancamentos.Image = CType(resources.GetObject("btn_Pesquisa_Lancamentos.Image"), System.Drawing.Image)
        Me.btn_Pesquisa_Lancamentos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisa_Lancamentos.Name = "btn_Pesquisa_Lancamentos"
        Me.btn_Pesquisa_Lancamentos.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Pesq_NotasDeEntrada
        '
        Me.btn_Pesq_NotasDeEntrada.Name = "btn_Pesq_NotasDeEntrada"
        Me.btn_Pesq_NotasDeEntrada.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_NotasDeEntrada.Text = "Notas de Entrada"
        '
        'btn_Pesq_NotasDeVenda
        '
        Me.btn_Pesq_NotasDeVenda.Name = "btn_Pesq_NotasDeVenda"
        Me.btn_Pesq_NotasDeVenda.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_NotasDeVenda.Text = "Notas de Venda"
        '
        'btn_Pesq_ContasPagar
        '
        Me.btn_Pesq_ContasPagar.Name = "btn_Pesq_ContasPagar"
        Me.btn_Pesq_ContasPagar.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_ContasPagar.Text = "Contas à Pagar"
        '
        'btn_Pesq_ContasReceber
        '
        Me.btn_Pesq_ContasReceber.Name = "btn_Pesq_ContasReceber"
        Me.btn_Pesq_ContasReceber.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_ContasReceber.Text = "Contas à Receber"
        '
        'btn_Pesq_CaixaDiario
        '
        Me.btn_Pesq_CaixaDiario.Name = "btn_Pesq_CaixaDiario"
        Me.btn_Pesq_CaixaDiario.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_CaixaDiario.Text = "Caixa Diário"
        '
        'btn_Pesq_Transferencias
        '
        Me.btn_Pesq_Transferencias.Name = "btn_Pesq_Transferencias"
        Me.btn_Pesq_Transferencias.Size = New System.Drawing.Size(318, 22)
        Me.btn_Pesq_Transferencias.Text = "Transferências"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ed_VlTotal)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.ed_Usuario)
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Lancamento)
        Me.GroupBox1.Controls.Add(Me.ed_DtEmissao)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.lbl_Entidade)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Entidade)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(781, 108)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(234, 80)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(100, 21)
        Me.ed_VlTotal.TabIndex = 71
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(234, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 13)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "Valor Total"
        '
        'ed_Usuario
        '
        Me.ed_Usuario.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Usuario.Location = New System.Drawing.Point(341, 80)
        Me.ed_Usuario.Name = "ed_Usuario"
        Me.ed_Usuario.Size = New System.Drawing.Size(295, 21)
        Me.ed_Usuario.TabIndex = 69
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
        'ed_Lancamento
        '
        Me.ed_Lancamento.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Lancamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Lancamento.Location = New System.Drawing.Point(128, 15)
        Me.ed_Lancamento.Name = "ed_Lancamento"
        Me.ed_Lancamento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Lancamento.TabIndex = 67
        Me.ed_Lancamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_DtEmissao
        '
        Me.ed_DtEmissao.BackColor = System.Drawing.SystemColors.Window
        Me.ed_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_DtEmissao.Location = New System.Drawing.Point(128, 80)
        Me.ed_DtEmissao.Name = "ed_DtEmissao"
        Me.ed_DtEmissao.Size = New System.Drawing.Size(100, 21)
        Me.ed_DtEmissao.TabIndex = 65
        Me.ed_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(342, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Usuário "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(128, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 13)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "Data Emissão"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(220, 43)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 55
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(62, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Entidade"
        '
        'ed_Entidade
        '
        Me.ed_Entidade.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Entidade.Location = New System.Drawing.Point(128, 39)
        Me.ed_Entidade.Name = "ed_Entidade"
        Me.ed_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.ed_Entidade.TabIndex = 45
        Me.ed_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(73, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Código"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.stb_Usuarios)
        Me.GroupBox2.Controls.Add(Me.lbl_Conta_Gerencial)
        Me.GroupBox2.Controls.Add(Me.btn_Conta_Gerencial)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.Controls.Add(Me.txt_Conta_Gerencial)
        Me.GroupBox2.Controls.Add(Me.txt_DtPagamento)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.ed_DtCompetencia)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txt_DtLancamento)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txt_VlCusto)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txt_NrPercentual)
        Me.GroupBox2.Controls.Add(Me.lbl_Centro_Custo)
        Me.GroupBox2.Controls.Add(Me.btn_Centro_Custo)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txt_Centro_Custo)
        Me.GroupBox2.Controls.Add(Me.ed_Item)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 133)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(781, 253)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lançamento dos Itens "
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(3, 17)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(775, 22)
        Me.stb_Usuarios.TabIndex = 216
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
        'lbl_Conta_Gerencial
        '
        Me.lbl_Conta_Gerencial.AutoSize = True
        Me.lbl_Conta_Gerencial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Gerencial.Location = New System.Drawing.Point(236, 102)
        Me.lbl_Conta_Gerencial.Name = "lbl_Conta_Gerencial"
        Me.lbl_Conta_Gerencial.Size = New System.Drawing.Size(108, 13)
        Me.lbl_Conta_Gerencial.TabIndex = 125
        Me.lbl_Conta_Gerencial.Text = "CONTA GERENCIAL"
        Me.lbl_Conta_Gerencial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_Conta_Gerencial
        '
        Me.btn_Conta_Gerencial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Gerencial.Location = New System.Drawing.Point(206, 97)
        Me.btn_Conta_Gerencial.Name = "btn_Conta_Gerencial"
        Me.btn_Conta_Gerencial.Size = New System.Drawing.Size(27, 23)
        Me.btn_Conta_Gerencial.TabIndex = 4
        Me.btn_Conta_Gerencial.TabStop = False
        Me.btn_Conta_Gerencial.Text = "..."
        Me.btn_Conta_Gerencial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Gerencial.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(35, 102)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(83, 13)
        Me.Label44.TabIndex = 124
        Me.Label44.Text = "Conta Gerencial"
        '
        'txt_Conta_Gerencial
        '
        Me.txt_Conta_Gerencial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Gerencial.Location = New System.Drawing.Point(146, 98)
        Me.txt_Conta_Gerencial.Name = "txt_Conta_Gerencial"
        Me.txt_Conta_Gerencial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Gerencial.TabIndex = 3
        Me.txt_Conta_Gerencial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtPagamento
        '
        Me.txt_DtPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtPagamento.Location = New System.Drawing.Point(146, 170)
        Me.txt_DtPagamento.Name = "txt_DtPagamento"
        Me.txt_DtPagamento.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtPagamento.TabIndex = 7
        Me.txt_DtPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(31, 174)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 13)
        Me.Label12.TabIndex = 92
        Me.Label12.Text = "Data Pagamento"
        '
        'ed_DtCompetencia
        '
        Me.ed_DtCompetencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_DtCompetencia.Location = New System.Drawing.Point(146, 146)
        Me.ed_DtCompetencia.Name = "ed_DtCompetencia"
        Me.ed_DtCompetencia.Size = New System.Drawing.Size(86, 21)
        Me.ed_DtCompetencia.TabIndex = 6
        Me.ed_DtCompetencia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(7, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(111, 13)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "Data Competência"
        '
        'txt_DtLancamento
        '
        Me.txt_DtLancamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtLancamento.Location = New System.Drawing.Point(146, 122)
        Me.txt_DtLancamento.Name = "txt_DtLancamento"
        Me.txt_DtLancamento.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtLancamento.TabIndex = 5
        Me.txt_DtLancamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 13)
        Me.Label5.TabIndex = 88
        Me.Label5.Text = "Data Lançamento"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(63, 222)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Vl. Custo"
        '
        'txt_VlCusto
        '
        Me.txt_VlCusto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlCusto.Location = New System.Drawing.Point(146, 218)
        Me.txt_VlCusto.Name = "txt_VlCusto"
        Me.txt_VlCusto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlCusto.TabIndex = 9
        Me.txt_VlCusto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(50, 198)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Percentual"
        '
        'txt_NrPercentual
        '
        Me.txt_NrPercentual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPercentual.Location = New System.Drawing.Point(146, 194)
        Me.txt_NrPercentual.Name = "txt_NrPercentual"
        Me.txt_NrPercentual.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPercentual.TabIndex = 8
        Me.txt_NrPercentual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Centro_Custo
        '
        Me.lbl_Centro_Custo.AutoSize = True
        Me.lbl_Centro_Custo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Centro_Custo.Location = New System.Drawing.Point(236, 78)
        Me.lbl_Centro_Custo.Name = "lbl_Centro_Custo"
        Me.lbl_Centro_Custo.Size = New System.Drawing.Size(90, 13)
        Me.lbl_Centro_Custo.TabIndex = 53
        Me.lbl_Centro_Custo.Text = "CENTRO CUSTO"
        Me.lbl_Centro_Custo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_Centro_Custo
        '
        Me.btn_Centro_Custo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Centro_Custo.Location = New System.Drawing.Point(206, 73)
        Me.btn_Centro_Custo.Name = "btn_Centro_Custo"
        Me.btn_Centro_Custo.Size = New System.Drawing.Size(27, 23)
        Me.btn_Centro_Custo.TabIndex = 2
        Me.btn_Centro_Custo.Text = "..."
        Me.btn_Centro_Custo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Centro_Custo.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(21, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(97, 13)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = "Centro de Custo"
        '
        'txt_Centro_Custo
        '
        Me.txt_Centro_Custo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Centro_Custo.Location = New System.Drawing.Point(146, 74)
        Me.txt_Centro_Custo.Name = "txt_Centro_Custo"
        Me.txt_Centro_Custo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Centro_Custo.TabIndex = 1
        Me.txt_Centro_Custo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(146, 50)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 0
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(83, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Item"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.StatusStrip1)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Desdobrado)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.ed_TotalQuantidade)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 549)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(781, 90)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Valores Totais"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 65)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(775, 22)
        Me.StatusStrip1.TabIndex = 83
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
        Me.Label25.Location = New System.Drawing.Point(96, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(110, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "VL. Total Desdobrado"
        '
        'ed_TotalVl_Desdobrado
        '
        Me.ed_TotalVl_Desdobrado.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Desdobrado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Desdobrado.Location = New System.Drawing.Point(99, 36)
        Me.ed_TotalVl_Desdobrado.Name = "ed_TotalVl_Desdobrado"
        Me.ed_TotalVl_Desdobrado.Size = New System.Drawing.Size(128, 21)
        Me.ed_TotalVl_Desdobrado.TabIndex = 1
        Me.ed_TotalVl_Desdobrado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(15, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 70
        Me.Label18.Text = "Quantidade"
        '
        'ed_TotalQuantidade
        '
        Me.ed_TotalQuantidade.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalQuantidade.Location = New System.Drawing.Point(7, 36)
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
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_CENTRO_CUSTO, Me.DS_CENTRO_CUSTO, Me.DT_LANCAMENTO, Me.DT_COMPETENCIA, Me.NR_PERCENTUAL, Me.VL_CUSTO})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 386)
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(781, 163)
        Me.dgv_Detalhamento.TabIndex = 3
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle12
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_CENTRO_CUSTO
        '
        Me.CD_CENTRO_CUSTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CENTRO_CUSTO.DataPropertyName = "CD_CENTRO_CUSTO"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CENTRO_CUSTO.DefaultCellStyle = DataGridViewCellStyle13
        Me.CD_CENTRO_CUSTO.HeaderText = "Cód."
        Me.CD_CENTRO_CUSTO.Name = "CD_CENTRO_CUSTO"
        Me.CD_CENTRO_CUSTO.Width = 40
        '
        'DS_CENTRO_CUSTO
        '
        Me.DS_CENTRO_CUSTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CENTRO_CUSTO.DataPropertyName = "DS_CENTRO_CUSTO"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.Format = "d"
        DataGridViewCellStyle14.NullValue = Nothing
        Me.DS_CENTRO_CUSTO.DefaultCellStyle = DataGridViewCellStyle14
        Me.DS_CENTRO_CUSTO.FillWeight = 129.813!
        Me.DS_CENTRO_CUSTO.HeaderText = "Centro de Custo"
        Me.DS_CENTRO_CUSTO.Name = "DS_CENTRO_CUSTO"
        '
        'DT_LANCAMENTO
        '
        Me.DT_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_LANCAMENTO.DataPropertyName = "DT_LANCAMENTO"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DT_LANCAMENTO.DefaultCellStyle = DataGridViewCellStyle15
        Me.DT_LANCAMENTO.HeaderText = "Dt. Lançamento"
        Me.DT_LANCAMENTO.Name = "DT_LANCAMENTO"
        '
        'DT_COMPETENCIA
        '
        Me.DT_COMPETENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_COMPETENCIA.DataPropertyName = "DT_COMPETENCIA"
        Me.DT_COMPETENCIA.HeaderText = "Dt. Competência"
        Me.DT_COMPETENCIA.Name = "DT_COMPETENCIA"
        '
        'NR_PERCENTUAL
        '
        Me.NR_PERCENTUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PERCENTUAL.DataPropertyName = "NR_PERCENTUAL"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "N2"
        DataGridViewCellStyle16.NullValue = Nothing
        Me.NR_PERCENTUAL.DefaultCellStyle = DataGridViewCellStyle16
        Me.NR_PERCENTUAL.FillWeight = 77.7769!
        Me.NR_PERCENTUAL.HeaderText = "Percentual"
        Me.NR_PERCENTUAL.Name = "NR_PERCENTUAL"
        '
        'VL_CUSTO
        '
        Me.VL_CUSTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO.DataPropertyName = "VL_CUSTO"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_CUSTO.DefaultCellStyle = DataGridViewCellStyle17
        Me.VL_CUSTO.HeaderText = "Vl. Custo"
        Me.VL_CUSTO.Name = "VL_CUSTO"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(315, 6)
        '
        'btn_GerarDesdobramentoOrigem
        '
        Me.btn_GerarDesdobramentoOrigem.Enabled = False
        Me.btn_GerarDesdobramentoOrigem.Name = "btn_GerarDesdobramentoOrigem"
        Me.btn_GerarDesdobramentoOrigem.Size = New System.Drawing.Size(318, 22)
        Me.btn_GerarDesdobramentoOrigem.Text = "Gerar Desdobramento de Acordo com Origem"
        '
        'frm_Custos_Desdobramentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 639)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Custos_Desdobramentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Desdobramento de Custos"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
