<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Outras_Notas_Carta_Correcao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Outras_Notas_Carta_Correcao))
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
        Me.btn_Transmitir = New System.Windows.Forms.ToolStripButton()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Email = New System.Windows.Forms.ToolStripButton()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ed_Usuario = New System.Windows.Forms.TextBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Lancamento = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ed_DtEmissao = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_Documento = New System.Windows.Forms.TextBox()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Entidade = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_Hora_Emissao = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.ed_NrProtocoloCCE = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ed_Status_CCE = New System.Windows.Forms.TextBox()
        Me.txt_DtEmissao = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lab_Motivo_VlUnitario = New System.Windows.Forms.Label()
        Me.txt_Motivo_VlUnitario = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_CORRECAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CORRECAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_STATUS_RETORNO_CCE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PROTOCOLO_CCE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Transmitir, Me.btn_Sair, Me.ToolStripSeparator1, Me.Loading, Me.btn_Email, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(950, 25)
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
        'btn_Transmitir
        '
        Me.btn_Transmitir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Transmitir.Image = CType(resources.GetObject("btn_Transmitir.Image"), System.Drawing.Image)
        Me.btn_Transmitir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Transmitir.Name = "btn_Transmitir"
        Me.btn_Transmitir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Transmitir.ToolTipText = "Transmitir Carta de Correção Eletrônica CC-e"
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
        Me.Loading.LoadingCircleControl.Location = New System.Drawing.Point(923, 1)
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
        'btn_Email
        '
        Me.btn_Email.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Email.Image = CType(resources.GetObject("btn_Email.Image"), System.Drawing.Image)
        Me.btn_Email.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Email.Name = "btn_Email"
        Me.btn_Email.Size = New System.Drawing.Size(23, 22)
        Me.btn_Email.ToolTipText = "Enviar Email CC-e [ Selecionadas ]"
        '
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ed_Usuario)
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Lancamento)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.ed_DtEmissao)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.ed_Documento)
        Me.GroupBox1.Controls.Add(Me.lbl_Entidade)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Entidade)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(950, 108)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'ed_Usuario
        '
        Me.ed_Usuario.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Usuario.Location = New System.Drawing.Point(293, 80)
        Me.ed_Usuario.Name = "ed_Usuario"
        Me.ed_Usuario.Size = New System.Drawing.Size(645, 21)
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
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(128, 64)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(51, 13)
        Me.Label17.TabIndex = 66
        Me.Label17.Text = "Número"
        '
        'ed_DtEmissao
        '
        Me.ed_DtEmissao.BackColor = System.Drawing.SystemColors.Window
        Me.ed_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_DtEmissao.Location = New System.Drawing.Point(191, 80)
        Me.ed_DtEmissao.Name = "ed_DtEmissao"
        Me.ed_DtEmissao.Size = New System.Drawing.Size(100, 21)
        Me.ed_DtEmissao.TabIndex = 65
        Me.ed_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(294, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Usuário "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(191, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 13)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "Data Emissão"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(7, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "Documento Fiscal"
        '
        'ed_Documento
        '
        Me.ed_Documento.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Documento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Documento.Location = New System.Drawing.Point(128, 80)
        Me.ed_Documento.Name = "ed_Documento"
        Me.ed_Documento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Documento.TabIndex = 47
        Me.ed_Documento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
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
        Me.Label7.Location = New System.Drawing.Point(57, 43)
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
        Me.Label1.Location = New System.Drawing.Point(36, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_Hora_Emissao)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label36)
        Me.GroupBox2.Controls.Add(Me.ed_NrProtocoloCCE)
        Me.GroupBox2.Controls.Add(Me.Label32)
        Me.GroupBox2.Controls.Add(Me.ed_Status_CCE)
        Me.GroupBox2.Controls.Add(Me.txt_DtEmissao)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.stb_Usuarios)
        Me.GroupBox2.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.GroupBox2.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.GroupBox2.Controls.Add(Me.ed_Item)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 133)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(950, 243)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lançamento dos Itens "
        '
        'txt_Hora_Emissao
        '
        Me.txt_Hora_Emissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Emissao.Location = New System.Drawing.Point(128, 94)
        Me.txt_Hora_Emissao.Name = "txt_Hora_Emissao"
        Me.txt_Hora_Emissao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Emissao.TabIndex = 3
        Me.txt_Hora_Emissao.Tag = "tag_hora_emissao"
        Me.txt_Hora_Emissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(30, 98)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(83, 13)
        Me.Label13.TabIndex = 228
        Me.Label13.Tag = "tag_hora_emissao"
        Me.Label13.Text = "Hora Emissão"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(34, 219)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(79, 13)
        Me.Label36.TabIndex = 224
        Me.Label36.Text = "Protocolo CC-e"
        '
        'ed_NrProtocoloCCE
        '
        Me.ed_NrProtocoloCCE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrProtocoloCCE.Location = New System.Drawing.Point(128, 215)
        Me.ed_NrProtocoloCCE.Name = "ed_NrProtocoloCCE"
        Me.ed_NrProtocoloCCE.Size = New System.Drawing.Size(162, 21)
        Me.ed_NrProtocoloCCE.TabIndex = 6
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(48, 195)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(65, 13)
        Me.Label32.TabIndex = 223
        Me.Label32.Text = "Status CC-e"
        '
        'ed_Status_CCE
        '
        Me.ed_Status_CCE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Status_CCE.Location = New System.Drawing.Point(128, 191)
        Me.ed_Status_CCE.Name = "ed_Status_CCE"
        Me.ed_Status_CCE.Size = New System.Drawing.Size(328, 21)
        Me.ed_Status_CCE.TabIndex = 5
        '
        'txt_DtEmissao
        '
        Me.txt_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao.Location = New System.Drawing.Point(128, 70)
        Me.txt_DtEmissao.Name = "txt_DtEmissao"
        Me.txt_DtEmissao.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtEmissao.TabIndex = 2
        Me.txt_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(30, 75)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 220
        Me.Label12.Text = "Data Emissão"
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(3, 17)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(944, 22)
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
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(64, 122)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(49, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 111
        Me.lab_Motivo_VlUnitario.Text = "Motivo "
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(128, 118)
        Me.txt_Motivo_VlUnitario.MaxLength = 1000
        Me.txt_Motivo_VlUnitario.Multiline = True
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(810, 70)
        Me.txt_Motivo_VlUnitario.TabIndex = 4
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
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.DT_CORRECAO, Me.DS_CORRECAO, Me.DS_STATUS_RETORNO_CCE, Me.NR_PROTOCOLO_CCE})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 376)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(950, 227)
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
        'DT_CORRECAO
        '
        Me.DT_CORRECAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_CORRECAO.DataPropertyName = "DT_CORRECAO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_CORRECAO.DefaultCellStyle = DataGridViewCellStyle3
        Me.DT_CORRECAO.HeaderText = "Dt. Correção"
        Me.DT_CORRECAO.Name = "DT_CORRECAO"
        Me.DT_CORRECAO.Width = 85
        '
        'DS_CORRECAO
        '
        Me.DS_CORRECAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CORRECAO.DataPropertyName = "DS_CORRECAO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_CORRECAO.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_CORRECAO.FillWeight = 129.813!
        Me.DS_CORRECAO.HeaderText = "Descrição da Correção"
        Me.DS_CORRECAO.Name = "DS_CORRECAO"
        '
        'DS_STATUS_RETORNO_CCE
        '
        Me.DS_STATUS_RETORNO_CCE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_STATUS_RETORNO_CCE.DataPropertyName = "DS_STATUS_RETORNO_CCE"
        Me.DS_STATUS_RETORNO_CCE.HeaderText = "Status"
        Me.DS_STATUS_RETORNO_CCE.Name = "DS_STATUS_RETORNO_CCE"
        Me.DS_STATUS_RETORNO_CCE.Width = 200
        '
        'NR_PROTOCOLO_CCE
        '
        Me.NR_PROTOCOLO_CCE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PROTOCOLO_CCE.DataPropertyName = "NR_PROTOCOLO_CCE"
        Me.NR_PROTOCOLO_CCE.HeaderText = "Protocolo"
        Me.NR_PROTOCOLO_CCE.Name = "NR_PROTOCOLO_CCE"
        Me.NR_PROTOCOLO_CCE.Width = 150
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 581)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(950, 22)
        Me.StatusStrip1.TabIndex = 4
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
        'frm_Outras_Notas_Carta_Correcao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(950, 603)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Outras_Notas_Carta_Correcao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Carta de Correção Eletrônica CC-e"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bar_Menu As ToolStrip
    Friend WithEvents btn_Novo As ToolStripButton
    Friend WithEvents btn_Editar As ToolStripButton
    Friend WithEvents btn_Excluir As ToolStripButton
    Friend WithEvents separador1 As ToolStripSeparator
    Friend WithEvents btn_Imprimir As ToolStripButton
    Friend WithEvents separador2 As ToolStripSeparator
    Friend WithEvents btn_Salvar As ToolStripButton
    Friend WithEvents btn_Cancelar As ToolStripButton
    Friend WithEvents separador3 As ToolStripSeparator
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Informacao As ToolStripButton
    Friend WithEvents separador4 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents ed_Documento As TextBox
    Friend WithEvents lbl_Entidade As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents ed_Entidade As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ed_DtEmissao As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ed_Item As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents ed_Lancamento As TextBox
    Friend WithEvents lbl_ID As Label
    Friend WithEvents ed_Usuario As TextBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents Loading As MRG.Controls.UI.LoadingCircleToolStripMenuItem
    Friend WithEvents dgv_Detalhamento As DataGridView
    Friend WithEvents lab_Motivo_VlUnitario As Label
    Friend WithEvents txt_Motivo_VlUnitario As TextBox
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents txt_DtEmissao As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents st_Status As ToolStripStatusLabel
    Friend WithEvents Label36 As Label
    Friend WithEvents ed_NrProtocoloCCE As TextBox
    Friend WithEvents Label32 As Label
    Friend WithEvents ed_Status_CCE As TextBox
    Friend WithEvents btn_Transmitir As ToolStripButton
    Friend WithEvents CD_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents DT_CORRECAO As DataGridViewTextBoxColumn
    Friend WithEvents DS_CORRECAO As DataGridViewTextBoxColumn
    Friend WithEvents DS_STATUS_RETORNO_CCE As DataGridViewTextBoxColumn
    Friend WithEvents NR_PROTOCOLO_CCE As DataGridViewTextBoxColumn
    Friend WithEvents txt_Hora_Emissao As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents btn_Email As ToolStripButton
End Class
