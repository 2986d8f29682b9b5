Partial Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    'O Windows Form Designer requer o método a seguir
    'Modificado no Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Exportar_Outros))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.cmbMeses = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gb_Ramo_Atividade = New System.Windows.Forms.GroupBox()
        Me.ckb_Transporte = New System.Windows.Forms.CheckBox()
        Me.ckb_Armazenagem = New System.Windows.Forms.CheckBox()
        Me.ckb_Fabricacao = New System.Windows.Forms.CheckBox()
        Me.ckb_Consumo = New System.Windows.Forms.CheckBox()
        Me.ckb_Transformacao = New System.Windows.Forms.CheckBox()
        Me.ckb_Producao = New System.Windows.Forms.CheckBox()
        Me.ckb_Comercializacao_Internacional = New System.Windows.Forms.CheckBox()
        Me.ckb_Comercializacao_Nacional = New System.Windows.Forms.CheckBox()
        Me.gb_Detalhamento_Livro = New System.Windows.Forms.GroupBox()
        Me.lbl_Conta_Escrit_Resumida = New System.Windows.Forms.Label()
        Me.btn_Conta_Escrit_Resumida = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Conta_Escrit_Resumida = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Natureza_Livro = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Nr_Ordem_Livro = New System.Windows.Forms.TextBox()
        Me.lbl_Grupo = New System.Windows.Forms.Label()
        Me.btn_Grupo = New System.Windows.Forms.Button()
        Me.txt_Grupo = New System.Windows.Forms.TextBox()
        Me.lab_Grupo = New System.Windows.Forms.Label()
        Me.lab_Cod_Revenda = New System.Windows.Forms.Label()
        Me.txt_Cod_Revenda = New System.Windows.Forms.TextBox()
        Me.lab_Unidade = New System.Windows.Forms.Label()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.btn_Unidade = New System.Windows.Forms.Button()
        Me.txt_Unidade = New System.Windows.Forms.TextBox()
        Me.lbDataMovimentacao = New System.Windows.Forms.Label()
        Me.cmb_UsarTabelaPreco = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmb_TipoArquivo = New System.Windows.Forms.ComboBox()
        Me.txt_Marca = New System.Windows.Forms.TextBox()
        Me.lab_Marca = New System.Windows.Forms.Label()
        Me.btn_Marca = New System.Windows.Forms.Button()
        Me.lbl_Marca = New System.Windows.Forms.Label()
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.btn_Produto = New System.Windows.Forms.Button()
        Me.lab_Produto = New System.Windows.Forms.Label()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.lab_SubGrupo = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.lab_Entidade = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lab_Filial = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.lab_Empresa = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.lbDataFinal = New System.Windows.Forms.Label()
        Me.lbDataInicial = New System.Windows.Forms.Label()
        Me.ckd_Opcoes = New System.Windows.Forms.CheckedListBox()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_Ramo_Atividade.SuspendLayout()
        Me.gb_Detalhamento_Livro.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(799, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 22)
        Me.ProgressBar.Visible = False
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.cmbMeses)
        Me.Panel.Controls.Add(Me.Label7)
        Me.Panel.Controls.Add(Me.gb_Ramo_Atividade)
        Me.Panel.Controls.Add(Me.gb_Detalhamento_Livro)
        Me.Panel.Controls.Add(Me.lbl_Grupo)
        Me.Panel.Controls.Add(Me.btn_Grupo)
        Me.Panel.Controls.Add(Me.txt_Grupo)
        Me.Panel.Controls.Add(Me.lab_Grupo)
        Me.Panel.Controls.Add(Me.lab_Cod_Revenda)
        Me.Panel.Controls.Add(Me.txt_Cod_Revenda)
        Me.Panel.Controls.Add(Me.lab_Unidade)
        Me.Panel.Controls.Add(Me.lbl_Unidade)
        Me.Panel.Controls.Add(Me.btn_Unidade)
        Me.Panel.Controls.Add(Me.txt_Unidade)
        Me.Panel.Controls.Add(Me.lbDataMovimentacao)
        Me.Panel.Controls.Add(Me.cmb_UsarTabelaPreco)
        Me.Panel.Controls.Add(Me.Label24)
        Me.Panel.Controls.Add(Me.cmb_TipoArquivo)
        Me.Panel.Controls.Add(Me.txt_Marca)
        Me.Panel.Controls.Add(Me.lab_Marca)
        Me.Panel.Controls.Add(Me.btn_Marca)
        Me.Panel.Controls.Add(Me.lbl_Marca)
        Me.Panel.Controls.Add(Me.lbl_Produto)
        Me.Panel.Controls.Add(Me.btn_Produto)
        Me.Panel.Controls.Add(Me.lab_Produto)
        Me.Panel.Controls.Add(Me.txt_Produto)
        Me.Panel.Controls.Add(Me.lbl_SubGrupo)
        Me.Panel.Controls.Add(Me.btn_SubGrupo)
        Me.Panel.Controls.Add(Me.lab_SubGrupo)
        Me.Panel.Controls.Add(Me.txt_SubGrupo)
        Me.Panel.Controls.Add(Me.lbl_Entidade)
        Me.Panel.Controls.Add(Me.btn_Entidade)
        Me.Panel.Controls.Add(Me.lab_Entidade)
        Me.Panel.Controls.Add(Me.txt_Entidade)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.txt_DtInicial)
        Me.Panel.Controls.Add(Me.txt_DtFinal)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.lab_Filial)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.lab_Empresa)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.lbDataFinal)
        Me.Panel.Controls.Add(Me.lbDataInicial)
        Me.Panel.Controls.Add(Me.ckd_Opcoes)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(799, 516)
        Me.Panel.TabIndex = 1
        '
        'cmbMeses
        '
        Me.cmbMeses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeses.Enabled = False
        Me.cmbMeses.FormattingEnabled = True
        Me.cmbMeses.Items.AddRange(New Object() {"Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro"})
        Me.cmbMeses.Location = New System.Drawing.Point(159, 30)
        Me.cmbMeses.Name = "cmbMeses"
        Me.cmbMeses.Size = New System.Drawing.Size(86, 21)
        Me.cmbMeses.TabIndex = 298
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Enabled = False
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(44, 322)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 297
        Me.Label7.Text = "Usar Tabela Preço"
        '
        'gb_Ramo_Atividade
        '
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Transporte)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Armazenagem)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Fabricacao)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Consumo)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Transformacao)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Producao)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Comercializacao_Internacional)
        Me.gb_Ramo_Atividade.Controls.Add(Me.ckb_Comercializacao_Nacional)
        Me.gb_Ramo_Atividade.Location = New System.Drawing.Point(399, 366)
        Me.gb_Ramo_Atividade.Name = "gb_Ramo_Atividade"
        Me.gb_Ramo_Atividade.Size = New System.Drawing.Size(309, 131)
        Me.gb_Ramo_Atividade.TabIndex = 296
        Me.gb_Ramo_Atividade.TabStop = False
        Me.gb_Ramo_Atividade.Text = "Ramo de Atividade"
        '
        'ckb_Transporte
        '
        Me.ckb_Transporte.AutoSize = True
        Me.ckb_Transporte.Checked = True
        Me.ckb_Transporte.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Transporte.Location = New System.Drawing.Point(206, 69)
        Me.ckb_Transporte.Name = "ckb_Transporte"
        Me.ckb_Transporte.Size = New System.Drawing.Size(79, 17)
        Me.ckb_Transporte.TabIndex = 8
        Me.ckb_Transporte.Text = "Transporte"
        Me.ckb_Transporte.UseVisualStyleBackColor = True
        '
        'ckb_Armazenagem
        '
        Me.ckb_Armazenagem.AutoSize = True
        Me.ckb_Armazenagem.Checked = True
        Me.ckb_Armazenagem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Armazenagem.Location = New System.Drawing.Point(206, 53)
        Me.ckb_Armazenagem.Name = "ckb_Armazenagem"
        Me.ckb_Armazenagem.Size = New System.Drawing.Size(94, 17)
        Me.ckb_Armazenagem.TabIndex = 7
        Me.ckb_Armazenagem.Text = "Armazenagem"
        Me.ckb_Armazenagem.UseVisualStyleBackColor = True
        '
        'ckb_Fabricacao
        '
        Me.ckb_Fabricacao.AutoSize = True
        Me.ckb_Fabricacao.Checked = True
        Me.ckb_Fabricacao.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Fabricacao.Location = New System.Drawing.Point(206, 37)
        Me.ckb_Fabricacao.Name = "ckb_Fabricacao"
        Me.ckb_Fabricacao.Size = New System.Drawing.Size(78, 17)
        Me.ckb_Fabricacao.TabIndex = 6
        Me.ckb_Fabricacao.Text = "Fabricação"
        Me.ckb_Fabricacao.UseVisualStyleBackColor = True
        '
        'ckb_Consumo
        '
        Me.ckb_Consumo.AutoSize = True
        Me.ckb_Consumo.Checked = True
        Me.ckb_Consumo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Consumo.Location = New System.Drawing.Point(206, 21)
        Me.ckb_Consumo.Name = "ckb_Consumo"
        Me.ckb_Consumo.Size = New System.Drawing.Size(70, 17)
        Me.ckb_Consumo.TabIndex = 5
        Me.ckb_Consumo.Text = "Consumo"
        Me.ckb_Consumo.UseVisualStyleBackColor = True
        '
        'ckb_Transformacao
        '
        Me.ckb_Transformacao.AutoSize = True
        Me.ckb_Transformacao.Checked = True
        Me.ckb_Transformacao.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Transformacao.Location = New System.Drawing.Point(11, 69)
        Me.ckb_Transformacao.Name = "ckb_Transformacao"
        Me.ckb_Transformacao.Size = New System.Drawing.Size(98, 17)
        Me.ckb_Transformacao.TabIndex = 3
        Me.ckb_Transformacao.Text = "Transformação"
        Me.ckb_Transformacao.UseVisualStyleBackColor = True
        '
        'ckb_Producao
        '
        Me.ckb_Producao.AutoSize = True
        Me.ckb_Producao.Checked = True
        Me.ckb_Producao.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Producao.Location = New System.Drawing.Point(11, 53)
        Me.ckb_Producao.Name = "ckb_Producao"
        Me.ckb_Producao.Size = New System.Drawing.Size(71, 17)
        Me.ckb_Producao.TabIndex = 2
        Me.ckb_Producao.Text = "Produção"
        Me.ckb_Producao.UseVisualStyleBackColor = True
        '
        'ckb_Comercializacao_Internacional
        '
        Me.ckb_Comercializacao_Internacional.AutoSize = True
        Me.ckb_Comercializacao_Internacional.Checked = True
        Me.ckb_Comercializacao_Internacional.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Comercializacao_Internacional.Location = New System.Drawing.Point(11, 37)
        Me.ckb_Comercializacao_Internacional.Name = "ckb_Comercializacao_Internacional"
        Me.ckb_Comercializacao_Internacional.Size = New System.Drawing.Size(168, 17)
        Me.ckb_Comercializacao_Internacional.TabIndex = 1
        Me.ckb_Comercializacao_Internacional.Text = "Comercialização Internacional"
        Me.ckb_Comercializacao_Internacional.UseVisualStyleBackColor = True
        '
        'ckb_Comercializacao_Nacional
        '
        Me.ckb_Comercializacao_Nacional.AutoSize = True
        Me.ckb_Comercializacao_Nacional.Checked = True
        Me.ckb_Comercializacao_Nacional.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_Comercializacao_Nacional.Location = New System.Drawing.Point(11, 21)
        Me.ckb_Comercializacao_Nacional.Name = "ckb_Comercializacao_Nacional"
        Me.ckb_Comercializacao_Nacional.Size = New System.Drawing.Size(145, 17)
        Me.ckb_Comercializacao_Nacional.TabIndex = 0
        Me.ckb_Comercializacao_Nacional.Text = "Comercialização Nacional"
        Me.ckb_Comercializacao_Nacional.UseVisualStyleBackColor = True
        '
        'gb_Detalhamento_Livro
        '
        Me.gb_Detalhamento_Livro.Controls.Add(Me.lbl_Conta_Escrit_Resumida)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.btn_Conta_Escrit_Resumida)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.Label6)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.txt_Conta_Escrit_Resumida)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.Label5)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.txt_Natureza_Livro)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.Label4)
        Me.gb_Detalhamento_Livro.Controls.Add(Me.txt_Nr_Ordem_Livro)
        Me.gb_Detalhamento_Livro.Location = New System.Drawing.Point(365, 233)
        Me.gb_Detalhamento_Livro.Name = "gb_Detalhamento_Livro"
        Me.gb_Detalhamento_Livro.Size = New System.Drawing.Size(422, 102)
        Me.gb_Detalhamento_Livro.TabIndex = 295
        Me.gb_Detalhamento_Livro.TabStop = False
        Me.gb_Detalhamento_Livro.Text = "Detalhes do Livro"
        Me.gb_Detalhamento_Livro.Visible = False
        '
        'lbl_Conta_Escrit_Resumida
        '
        Me.lbl_Conta_Escrit_Resumida.AutoSize = True
        Me.lbl_Conta_Escrit_Resumida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Escrit_Resumida.Location = New System.Drawing.Point(258, 76)
        Me.lbl_Conta_Escrit_Resumida.Name = "lbl_Conta_Escrit_Resumida"
        Me.lbl_Conta_Escrit_Resumida.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Conta_Escrit_Resumida.TabIndex = 296
        Me.lbl_Conta_Escrit_Resumida.Text = "UNIDADE"
        '
        'btn_Conta_Escrit_Resumida
        '
        Me.btn_Conta_Escrit_Resumida.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Escrit_Resumida.Location = New System.Drawing.Point(227, 71)
        Me.btn_Conta_Escrit_Resumida.Name = "btn_Conta_Escrit_Resumida"
        Me.btn_Conta_Escrit_Resumida.Size = New System.Drawing.Size(25, 23)
        Me.btn_Conta_Escrit_Resumida.TabIndex = 296
        Me.btn_Conta_Escrit_Resumida.Text = "..."
        Me.btn_Conta_Escrit_Resumida.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Escrit_Resumida.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(147, 13)
        Me.Label6.TabIndex = 301
        Me.Label6.Text = "Conta Escrituração Resumida"
        '
        'txt_Conta_Escrit_Resumida
        '
        Me.txt_Conta_Escrit_Resumida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Escrit_Resumida.Location = New System.Drawing.Point(161, 72)
        Me.txt_Conta_Escrit_Resumida.MaxLength = 9
        Me.txt_Conta_Escrit_Resumida.Name = "txt_Conta_Escrit_Resumida"
        Me.txt_Conta_Escrit_Resumida.Size = New System.Drawing.Size(65, 21)
        Me.txt_Conta_Escrit_Resumida.TabIndex = 300
        Me.txt_Conta_Escrit_Resumida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(63, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 299
        Me.Label5.Text = "Natureza do Livro"
        '
        'txt_Natureza_Livro
        '
        Me.txt_Natureza_Livro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_Livro.Location = New System.Drawing.Point(161, 49)
        Me.txt_Natureza_Livro.MaxLength = 100
        Me.txt_Natureza_Livro.Name = "txt_Natureza_Livro"
        Me.txt_Natureza_Livro.Size = New System.Drawing.Size(125, 21)
        Me.txt_Natureza_Livro.TabIndex = 298
        Me.txt_Natureza_Livro.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(57, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 297
        Me.Label4.Text = "Nr. Ordem do Livro"
        '
        'txt_Nr_Ordem_Livro
        '
        Me.txt_Nr_Ordem_Livro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nr_Ordem_Livro.Location = New System.Drawing.Point(161, 26)
        Me.txt_Nr_Ordem_Livro.MaxLength = 9
        Me.txt_Nr_Ordem_Livro.Name = "txt_Nr_Ordem_Livro"
        Me.txt_Nr_Ordem_Livro.Size = New System.Drawing.Size(65, 21)
        Me.txt_Nr_Ordem_Livro.TabIndex = 296
        Me.txt_Nr_Ordem_Livro.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Grupo
        '
        Me.lbl_Grupo.AutoSize = True
        Me.lbl_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Grupo.Location = New System.Drawing.Point(250, 203)
        Me.lbl_Grupo.Name = "lbl_Grupo"
        Me.lbl_Grupo.Size = New System.Drawing.Size(46, 13)
        Me.lbl_Grupo.TabIndex = 294
        Me.lbl_Grupo.Text = "GRUPO"
        '
        'btn_Grupo
        '
        Me.btn_Grupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Grupo.Location = New System.Drawing.Point(219, 197)
        Me.btn_Grupo.Name = "btn_Grupo"
        Me.btn_Grupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Grupo.TabIndex = 12
        Me.btn_Grupo.Text = "..."
        Me.btn_Grupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Grupo.UseVisualStyleBackColor = True
        '
        'txt_Grupo
        '
        Me.txt_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Grupo.Location = New System.Drawing.Point(159, 198)
        Me.txt_Grupo.MaxLength = 6
        Me.txt_Grupo.Name = "txt_Grupo"
        Me.txt_Grupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Grupo.TabIndex = 11
        Me.txt_Grupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Grupo
        '
        Me.lab_Grupo.AutoSize = True
        Me.lab_Grupo.Location = New System.Drawing.Point(105, 202)
        Me.lab_Grupo.Name = "lab_Grupo"
        Me.lab_Grupo.Size = New System.Drawing.Size(36, 13)
        Me.lab_Grupo.TabIndex = 291
        Me.lab_Grupo.Text = "Grupo"
        '
        'lab_Cod_Revenda
        '
        Me.lab_Cod_Revenda.AutoSize = True
        Me.lab_Cod_Revenda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Cod_Revenda.Location = New System.Drawing.Point(55, 298)
        Me.lab_Cod_Revenda.Name = "lab_Cod_Revenda"
        Me.lab_Cod_Revenda.Size = New System.Drawing.Size(86, 13)
        Me.lab_Cod_Revenda.TabIndex = 290
        Me.lab_Cod_Revenda.Text = "Código Revenda"
        '
        'txt_Cod_Revenda
        '
        Me.txt_Cod_Revenda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_Revenda.Location = New System.Drawing.Point(159, 294)
        Me.txt_Cod_Revenda.MaxLength = 9
        Me.txt_Cod_Revenda.Name = "txt_Cod_Revenda"
        Me.txt_Cod_Revenda.Size = New System.Drawing.Size(85, 21)
        Me.txt_Cod_Revenda.TabIndex = 19
        Me.txt_Cod_Revenda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Unidade
        '
        Me.lab_Unidade.AutoSize = True
        Me.lab_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Unidade.Location = New System.Drawing.Point(95, 274)
        Me.lab_Unidade.Name = "lab_Unidade"
        Me.lab_Unidade.Size = New System.Drawing.Size(46, 13)
        Me.lab_Unidade.TabIndex = 286
        Me.lab_Unidade.Text = "Unidade"
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(250, 275)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 285
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'btn_Unidade
        '
        Me.btn_Unidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Unidade.Location = New System.Drawing.Point(219, 269)
        Me.btn_Unidade.Name = "btn_Unidade"
        Me.btn_Unidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Unidade.TabIndex = 18
        Me.btn_Unidade.Text = "..."
        Me.btn_Unidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Unidade.UseVisualStyleBackColor = True
        '
        'txt_Unidade
        '
        Me.txt_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Unidade.Location = New System.Drawing.Point(159, 270)
        Me.txt_Unidade.MaxLength = 9
        Me.txt_Unidade.Name = "txt_Unidade"
        Me.txt_Unidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Unidade.TabIndex = 17
        Me.txt_Unidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbDataMovimentacao
        '
        Me.lbDataMovimentacao.AutoSize = True
        Me.lbDataMovimentacao.Enabled = False
        Me.lbDataMovimentacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDataMovimentacao.Location = New System.Drawing.Point(17, 33)
        Me.lbDataMovimentacao.Name = "lbDataMovimentacao"
        Me.lbDataMovimentacao.Size = New System.Drawing.Size(121, 13)
        Me.lbDataMovimentacao.TabIndex = 282
        Me.lbDataMovimentacao.Text = "Data Movimentação"
        '
        'cmb_UsarTabelaPreco
        '
        Me.cmb_UsarTabelaPreco.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_UsarTabelaPreco.Enabled = False
        Me.cmb_UsarTabelaPreco.FormattingEnabled = True
        Me.cmb_UsarTabelaPreco.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_UsarTabelaPreco.Location = New System.Drawing.Point(159, 318)
        Me.cmb_UsarTabelaPreco.Name = "cmb_UsarTabelaPreco"
        Me.cmb_UsarTabelaPreco.Size = New System.Drawing.Size(86, 21)
        Me.cmb_UsarTabelaPreco.TabIndex = 20
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(43, 10)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(95, 13)
        Me.Label24.TabIndex = 171
        Me.Label24.Text = "Tipo do Arquivo"
        '
        'cmb_TipoArquivo
        '
        Me.cmb_TipoArquivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_TipoArquivo.FormattingEnabled = True
        Me.cmb_TipoArquivo.Items.AddRange(New Object() {"PEGASUS - MOVIMENTO ESTOQUE", "FARMACIAS SESI", "CLA-CEREAIS", "PREÇOS", "BALANÇA FILIZOLA", "I-SIMP - AGÊNCIA NACIONAL DO PETRÓLEO", "SCANC - AGÊNCIA NACIONAL DO PETRÓLEO", "MAPAS - POLÍCIA FEDERAL", "LAYOUT GERAL - EXPORTAÇÃO DE CLIENTES", "LAYOUT GERAL - EXPORTAÇÃO DE PRODUTOS", "ENTIDADES - NFE", "BASF", "GENEXIS", "BALANÇA TOLEDO PRIX5", "TABELA DE PREÇOS", "INVENTÁRIO", "MAPA D1 - MICHELIN", "BLUELYNX DOWNLOAD - MOBILE", "BASF - ESTOQUE DIÁRIO", "LIVRO RAZÃO AUXILIAR - ECD", "ACCERA - MOVIMENTO ESTOQUE", "SICCA", "SIGA", "ACODE", "DOW", "MAPA D1 - MICHELIN V2", "MAPAS - POLÍCIA FEDERAL SIPROQUIM 2", "SICOFA", "CONTAS A RECEBER - FER", "OBTENÇÃO DE CRÉDITOS TRIBUTÁRIOS - NOTAS DE EXPORTAÇÃO"})
        Me.cmb_TipoArquivo.Location = New System.Drawing.Point(159, 6)
        Me.cmb_TipoArquivo.Name = "cmb_TipoArquivo"
        Me.cmb_TipoArquivo.Size = New System.Drawing.Size(482, 21)
        Me.cmb_TipoArquivo.TabIndex = 0
        Me.cmb_TipoArquivo.TabStop = False
        '
        'txt_Marca
        '
        Me.txt_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Marca.Location = New System.Drawing.Point(159, 246)
        Me.txt_Marca.Name = "txt_Marca"
        Me.txt_Marca.Size = New System.Drawing.Size(60, 21)
        Me.txt_Marca.TabIndex = 15
        Me.txt_Marca.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Marca
        '
        Me.lab_Marca.AutoSize = True
        Me.lab_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Marca.Location = New System.Drawing.Point(105, 250)
        Me.lab_Marca.Name = "lab_Marca"
        Me.lab_Marca.Size = New System.Drawing.Size(36, 13)
        Me.lab_Marca.TabIndex = 129
        Me.lab_Marca.Text = "Marca"
        '
        'btn_Marca
        '
        Me.btn_Marca.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Marca.Location = New System.Drawing.Point(219, 245)
        Me.btn_Marca.Name = "btn_Marca"
        Me.btn_Marca.Size = New System.Drawing.Size(25, 23)
        Me.btn_Marca.TabIndex = 16
        Me.btn_Marca.Text = "..."
        Me.btn_Marca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Marca.UseVisualStyleBackColor = True
        '
        'lbl_Marca
        '
        Me.lbl_Marca.AutoSize = True
        Me.lbl_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Marca.Location = New System.Drawing.Point(250, 251)
        Me.lbl_Marca.Name = "lbl_Marca"
        Me.lbl_Marca.Size = New System.Drawing.Size(48, 13)
        Me.lbl_Marca.TabIndex = 130
        Me.lbl_Marca.Text = "MARCA"
        '
        'lbl_Produto
        '
        Me.lbl_Produto.AutoSize = True
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.Location = New System.Drawing.Point(250, 179)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(61, 13)
        Me.lbl_Produto.TabIndex = 128
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(219, 173)
        Me.btn_Produto.Name = "btn_Produto"
        Me.btn_Produto.Size = New System.Drawing.Size(25, 23)
        Me.btn_Produto.TabIndex = 10
        Me.btn_Produto.Text = "..."
        Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Produto.UseVisualStyleBackColor = True
        '
        'lab_Produto
        '
        Me.lab_Produto.AutoSize = True
        Me.lab_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Produto.Location = New System.Drawing.Point(96, 178)
        Me.lab_Produto.Name = "lab_Produto"
        Me.lab_Produto.Size = New System.Drawing.Size(45, 13)
        Me.lab_Produto.TabIndex = 127
        Me.lab_Produto.Text = "Produto"
        '
        'txt_Produto
        '
        Me.txt_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(159, 174)
        Me.txt_Produto.MaxLength = 6
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
        Me.txt_Produto.TabIndex = 9
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_SubGrupo
        '
        Me.lbl_SubGrupo.AutoSize = True
        Me.lbl_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(250, 227)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 126
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(219, 221)
        Me.btn_SubGrupo.Name = "btn_SubGrupo"
        Me.btn_SubGrupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubGrupo.TabIndex = 14
        Me.btn_SubGrupo.Text = "..."
        Me.btn_SubGrupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubGrupo.UseVisualStyleBackColor = True
        '
        'lab_SubGrupo
        '
        Me.lab_SubGrupo.AutoSize = True
        Me.lab_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_SubGrupo.Location = New System.Drawing.Point(87, 226)
        Me.lab_SubGrupo.Name = "lab_SubGrupo"
        Me.lab_SubGrupo.Size = New System.Drawing.Size(54, 13)
        Me.lab_SubGrupo.TabIndex = 125
        Me.lab_SubGrupo.Text = "SubGrupo"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(159, 222)
        Me.txt_SubGrupo.MaxLength = 6
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 13
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(250, 155)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 106
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(219, 149)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade.TabIndex = 8
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'lab_Entidade
        '
        Me.lab_Entidade.AutoSize = True
        Me.lab_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Entidade.Location = New System.Drawing.Point(92, 154)
        Me.lab_Entidade.Name = "lab_Entidade"
        Me.lab_Entidade.Size = New System.Drawing.Size(49, 13)
        Me.lab_Entidade.TabIndex = 105
        Me.lab_Entidade.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(159, 150)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 7
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 370)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(132, 13)
        Me.Label2.TabIndex = 102
        Me.Label2.Text = "Opções de Exportação"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(683, 341)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 23
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(159, 342)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(523, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 22
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 346)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Caminho do Arquivo"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(159, 54)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 1
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(159, 78)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 2
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(250, 131)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 98
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(219, 125)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 6
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'lab_Filial
        '
        Me.lab_Filial.AutoSize = True
        Me.lab_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Filial.Location = New System.Drawing.Point(109, 130)
        Me.lab_Filial.Name = "lab_Filial"
        Me.lab_Filial.Size = New System.Drawing.Size(32, 13)
        Me.lab_Filial.TabIndex = 97
        Me.lab_Filial.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(159, 126)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 5
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(250, 107)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 96
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(219, 101)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 4
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'lab_Empresa
        '
        Me.lab_Empresa.AutoSize = True
        Me.lab_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Empresa.Location = New System.Drawing.Point(85, 106)
        Me.lab_Empresa.Name = "lab_Empresa"
        Me.lab_Empresa.Size = New System.Drawing.Size(56, 13)
        Me.lab_Empresa.TabIndex = 95
        Me.lab_Empresa.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(159, 102)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 3
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbDataFinal
        '
        Me.lbDataFinal.AutoSize = True
        Me.lbDataFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDataFinal.Location = New System.Drawing.Point(78, 82)
        Me.lbDataFinal.Name = "lbDataFinal"
        Me.lbDataFinal.Size = New System.Drawing.Size(63, 13)
        Me.lbDataFinal.TabIndex = 94
        Me.lbDataFinal.Text = "Data Final"
        '
        'lbDataInicial
        '
        Me.lbDataInicial.AutoSize = True
        Me.lbDataInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDataInicial.Location = New System.Drawing.Point(67, 58)
        Me.lbDataInicial.Name = "lbDataInicial"
        Me.lbDataInicial.Size = New System.Drawing.Size(71, 13)
        Me.lbDataInicial.TabIndex = 93
        Me.lbDataInicial.Text = "Data Inicial"
        '
        'ckd_Opcoes
        '
        Me.ckd_Opcoes.CheckOnClick = True
        Me.ckd_Opcoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckd_Opcoes.FormattingEnabled = True
        Me.ckd_Opcoes.Items.AddRange(New Object() {"Estoque", "Estoque Movimentação"})
        Me.ckd_Opcoes.Location = New System.Drawing.Point(159, 366)
        Me.ckd_Opcoes.Name = "ckd_Opcoes"
        Me.ckd_Opcoes.Size = New System.Drawing.Size(234, 132)
        Me.ckd_Opcoes.TabIndex = 28
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 541)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(799, 115)
        Me.TreeView.TabIndex = 11
        '
        'frm_Exportar_Outros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(799, 656)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Exportar_Outros"
        Me.Tag = "9"
        Me.Text = "Gerador de Arquivos/Exportar Dados"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.gb_Ramo_Atividade.ResumeLayout(False)
        Me.gb_Ramo_Atividade.PerformLayout()
        Me.gb_Detalhamento_Livro.ResumeLayout(False)
        Me.gb_Detalhamento_Livro.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
