Partial Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_NFCeSAT))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ExcluirDados = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_SalvarTreeView = New System.Windows.Forms.ToolStripButton()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Impressora = New System.Windows.Forms.TextBox()
        Me.btn_Impressora = New System.Windows.Forms.Button()
        Me.lbl_Impressora = New System.Windows.Forms.Label()
        Me.cmb_CadastraProduto = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_FormaPagamento = New System.Windows.Forms.Label()
        Me.btn_FormaPagamento = New System.Windows.Forms.Button()
        Me.label_FormaPagamento = New System.Windows.Forms.Label()
        Me.txt_FormaPagamento = New System.Windows.Forms.TextBox()
        Me.cmb_TipoArquivoImportar = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.lab_Entidade = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.cmb_GeraFinanceiro = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Natureza_ST = New System.Windows.Forms.TextBox()
        Me.btn_Natureza_ST = New System.Windows.Forms.Button()
        Me.lbl_Natureza_ST = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.label_SubGrupo = New System.Windows.Forms.Label()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.txt_Tipo_Item = New System.Windows.Forms.TextBox()
        Me.label_TipoItem = New System.Windows.Forms.Label()
        Me.btn_Tipo_Item = New System.Windows.Forms.Button()
        Me.lbl_Tipo_Item = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Natureza = New System.Windows.Forms.TextBox()
        Me.btn_Natureza = New System.Windows.Forms.Button()
        Me.lbl_Natureza = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.gb_ExcluirDados = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Impressora_Movimento = New System.Windows.Forms.TextBox()
        Me.btn_Impressora_Movimento = New System.Windows.Forms.Button()
        Me.lbl_Impressora_Movimento = New System.Windows.Forms.Label()
        Me.btn_ExecutarExclusaoParcial = New System.Windows.Forms.Button()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btn_ExecutarExclusao = New System.Windows.Forms.Button()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.cmbTipoPagamento = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_ExcluirDados.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar, Me.ToolStripSeparator2, Me.btn_Historico_Alteracoes, Me.ToolStripSeparator3, Me.btn_ExcluirDados, Me.ToolStripSeparator4, Me.btn_SalvarTreeView})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(896, 25)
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
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ExcluirDados
        '
        Me.btn_ExcluirDados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ExcluirDados.Image = CType(resources.GetObject("btn_ExcluirDados.Image"), System.Drawing.Image)
        Me.btn_ExcluirDados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ExcluirDados.Name = "btn_ExcluirDados"
        Me.btn_ExcluirDados.Size = New System.Drawing.Size(23, 22)
        Me.btn_ExcluirDados.Text = "Excluir Movimento"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_SalvarTreeView
        '
        Me.btn_SalvarTreeView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_SalvarTreeView.Image = CType(resources.GetObject("btn_SalvarTreeView.Image"), System.Drawing.Image)
        Me.btn_SalvarTreeView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_SalvarTreeView.Name = "btn_SalvarTreeView"
        Me.btn_SalvarTreeView.Size = New System.Drawing.Size(23, 22)
        Me.btn_SalvarTreeView.Text = "Salvar Resumo das Ocorrências"
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.cmbTipoPagamento)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.txt_Impressora)
        Me.Panel.Controls.Add(Me.btn_Impressora)
        Me.Panel.Controls.Add(Me.lbl_Impressora)
        Me.Panel.Controls.Add(Me.cmb_CadastraProduto)
        Me.Panel.Controls.Add(Me.Label5)
        Me.Panel.Controls.Add(Me.lbl_FormaPagamento)
        Me.Panel.Controls.Add(Me.btn_FormaPagamento)
        Me.Panel.Controls.Add(Me.label_FormaPagamento)
        Me.Panel.Controls.Add(Me.txt_FormaPagamento)
        Me.Panel.Controls.Add(Me.cmb_TipoArquivoImportar)
        Me.Panel.Controls.Add(Me.Label22)
        Me.Panel.Controls.Add(Me.lbl_Entidade)
        Me.Panel.Controls.Add(Me.btn_Entidade)
        Me.Panel.Controls.Add(Me.lab_Entidade)
        Me.Panel.Controls.Add(Me.txt_Entidade)
        Me.Panel.Controls.Add(Me.cmb_GeraFinanceiro)
        Me.Panel.Controls.Add(Me.Label8)
        Me.Panel.Controls.Add(Me.Label7)
        Me.Panel.Controls.Add(Me.txt_Natureza_ST)
        Me.Panel.Controls.Add(Me.btn_Natureza_ST)
        Me.Panel.Controls.Add(Me.lbl_Natureza_ST)
        Me.Panel.Controls.Add(Me.txt_SubGrupo)
        Me.Panel.Controls.Add(Me.label_SubGrupo)
        Me.Panel.Controls.Add(Me.btn_SubGrupo)
        Me.Panel.Controls.Add(Me.lbl_SubGrupo)
        Me.Panel.Controls.Add(Me.txt_Tipo_Item)
        Me.Panel.Controls.Add(Me.label_TipoItem)
        Me.Panel.Controls.Add(Me.btn_Tipo_Item)
        Me.Panel.Controls.Add(Me.lbl_Tipo_Item)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.txt_Natureza)
        Me.Panel.Controls.Add(Me.btn_Natureza)
        Me.Panel.Controls.Add(Me.lbl_Natureza)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(896, 308)
        Me.Panel.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(204, 283)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 13)
        Me.Label4.TabIndex = 311
        Me.Label4.Text = "Caixa/Impressora"
        '
        'txt_Impressora
        '
        Me.txt_Impressora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Impressora.Location = New System.Drawing.Point(335, 279)
        Me.txt_Impressora.MaxLength = 6
        Me.txt_Impressora.Name = "txt_Impressora"
        Me.txt_Impressora.Size = New System.Drawing.Size(60, 21)
        Me.txt_Impressora.TabIndex = 309
        Me.txt_Impressora.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Impressora
        '
        Me.btn_Impressora.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Impressora.Location = New System.Drawing.Point(395, 278)
        Me.btn_Impressora.Name = "btn_Impressora"
        Me.btn_Impressora.Size = New System.Drawing.Size(25, 23)
        Me.btn_Impressora.TabIndex = 310
        Me.btn_Impressora.Text = "..."
        Me.btn_Impressora.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Impressora.UseVisualStyleBackColor = True
        '
        'lbl_Impressora
        '
        Me.lbl_Impressora.AutoSize = True
        Me.lbl_Impressora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Impressora.Location = New System.Drawing.Point(423, 283)
        Me.lbl_Impressora.Name = "lbl_Impressora"
        Me.lbl_Impressora.Size = New System.Drawing.Size(81, 13)
        Me.lbl_Impressora.TabIndex = 312
        Me.lbl_Impressora.Text = "IMPRESSORA"
        '
        'cmb_CadastraProduto
        '
        Me.cmb_CadastraProduto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_CadastraProduto.FormattingEnabled = True
        Me.cmb_CadastraProduto.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_CadastraProduto.Location = New System.Drawing.Point(335, 159)
        Me.cmb_CadastraProduto.Name = "cmb_CadastraProduto"
        Me.cmb_CadastraProduto.Size = New System.Drawing.Size(131, 21)
        Me.cmb_CadastraProduto.TabIndex = 307
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(177, 162)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(137, 13)
        Me.Label5.TabIndex = 308
        Me.Label5.Text = "Cadastra Produto Novo"
        '
        'lbl_FormaPagamento
        '
        Me.lbl_FormaPagamento.AutoSize = True
        Me.lbl_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FormaPagamento.Location = New System.Drawing.Point(423, 139)
        Me.lbl_FormaPagamento.Name = "lbl_FormaPagamento"
        Me.lbl_FormaPagamento.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FormaPagamento.TabIndex = 306
        Me.lbl_FormaPagamento.Text = "FORMA DE PAGAMENTO"
        '
        'btn_FormaPagamento
        '
        Me.btn_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FormaPagamento.Location = New System.Drawing.Point(395, 134)
        Me.btn_FormaPagamento.Name = "btn_FormaPagamento"
        Me.btn_FormaPagamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_FormaPagamento.TabIndex = 304
        Me.btn_FormaPagamento.Text = "..."
        Me.btn_FormaPagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FormaPagamento.UseVisualStyleBackColor = True
        '
        'label_FormaPagamento
        '
        Me.label_FormaPagamento.AutoSize = True
        Me.label_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_FormaPagamento.Location = New System.Drawing.Point(186, 138)
        Me.label_FormaPagamento.Name = "label_FormaPagamento"
        Me.label_FormaPagamento.Size = New System.Drawing.Size(128, 13)
        Me.label_FormaPagamento.TabIndex = 305
        Me.label_FormaPagamento.Text = "Forma de Pagamento"
        '
        'txt_FormaPagamento
        '
        Me.txt_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FormaPagamento.Location = New System.Drawing.Point(335, 135)
        Me.txt_FormaPagamento.Name = "txt_FormaPagamento"
        Me.txt_FormaPagamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_FormaPagamento.TabIndex = 303
        Me.txt_FormaPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmb_TipoArquivoImportar
        '
        Me.cmb_TipoArquivoImportar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_TipoArquivoImportar.FormattingEnabled = True
        Me.cmb_TipoArquivoImportar.Items.AddRange(New Object() {"0 - NFC-e", "1 - CF-e"})
        Me.cmb_TipoArquivoImportar.Location = New System.Drawing.Point(335, 39)
        Me.cmb_TipoArquivoImportar.Name = "cmb_TipoArquivoImportar"
        Me.cmb_TipoArquivoImportar.Size = New System.Drawing.Size(131, 21)
        Me.cmb_TipoArquivoImportar.TabIndex = 301
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(164, 42)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(150, 13)
        Me.Label22.TabIndex = 302
        Me.Label22.Text = "Tipo de Arquivo Importar"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(423, 91)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 286
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(395, 86)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade.TabIndex = 16
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'lab_Entidade
        '
        Me.lab_Entidade.AutoSize = True
        Me.lab_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Entidade.Location = New System.Drawing.Point(225, 90)
        Me.lab_Entidade.Name = "lab_Entidade"
        Me.lab_Entidade.Size = New System.Drawing.Size(89, 13)
        Me.lab_Entidade.TabIndex = 285
        Me.lab_Entidade.Text = "Cliente Padrão"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(335, 87)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 15
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmb_GeraFinanceiro
        '
        Me.cmb_GeraFinanceiro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraFinanceiro.FormattingEnabled = True
        Me.cmb_GeraFinanceiro.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_GeraFinanceiro.Location = New System.Drawing.Point(335, 111)
        Me.cmb_GeraFinanceiro.Name = "cmb_GeraFinanceiro"
        Me.cmb_GeraFinanceiro.Size = New System.Drawing.Size(131, 21)
        Me.cmb_GeraFinanceiro.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(140, 114)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(174, 13)
        Me.Label8.TabIndex = 278
        Me.Label8.Text = "Gera Lançamentos Financeiro"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(207, 259)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 13)
        Me.Label7.TabIndex = 275
        Me.Label7.Text = "Natureza ICMS ST"
        '
        'txt_Natureza_ST
        '
        Me.txt_Natureza_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_ST.Location = New System.Drawing.Point(335, 255)
        Me.txt_Natureza_ST.MaxLength = 6
        Me.txt_Natureza_ST.Name = "txt_Natureza_ST"
        Me.txt_Natureza_ST.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza_ST.TabIndex = 8
        Me.txt_Natureza_ST.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza_ST
        '
        Me.btn_Natureza_ST.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza_ST.Location = New System.Drawing.Point(395, 254)
        Me.btn_Natureza_ST.Name = "btn_Natureza_ST"
        Me.btn_Natureza_ST.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza_ST.TabIndex = 9
        Me.btn_Natureza_ST.Text = "..."
        Me.btn_Natureza_ST.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza_ST.UseVisualStyleBackColor = True
        '
        'lbl_Natureza_ST
        '
        Me.lbl_Natureza_ST.AutoSize = True
        Me.lbl_Natureza_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza_ST.Location = New System.Drawing.Point(423, 259)
        Me.lbl_Natureza_ST.Name = "lbl_Natureza_ST"
        Me.lbl_Natureza_ST.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza_ST.TabIndex = 276
        Me.lbl_Natureza_ST.Text = "NATUREZA"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(335, 183)
        Me.txt_SubGrupo.MaxLength = 9
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 2
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label_SubGrupo
        '
        Me.label_SubGrupo.AutoSize = True
        Me.label_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_SubGrupo.Location = New System.Drawing.Point(252, 187)
        Me.label_SubGrupo.Name = "label_SubGrupo"
        Me.label_SubGrupo.Size = New System.Drawing.Size(62, 13)
        Me.label_SubGrupo.TabIndex = 268
        Me.label_SubGrupo.Text = "SubGrupo"
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(395, 182)
        Me.btn_SubGrupo.Name = "btn_SubGrupo"
        Me.btn_SubGrupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubGrupo.TabIndex = 3
        Me.btn_SubGrupo.Text = "..."
        Me.btn_SubGrupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubGrupo.UseVisualStyleBackColor = True
        '
        'lbl_SubGrupo
        '
        Me.lbl_SubGrupo.AutoSize = True
        Me.lbl_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(423, 187)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 269
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'txt_Tipo_Item
        '
        Me.txt_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Item.Location = New System.Drawing.Point(335, 207)
        Me.txt_Tipo_Item.MaxLength = 9
        Me.txt_Tipo_Item.Name = "txt_Tipo_Item"
        Me.txt_Tipo_Item.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Item.TabIndex = 4
        Me.txt_Tipo_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label_TipoItem
        '
        Me.label_TipoItem.AutoSize = True
        Me.label_TipoItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label_TipoItem.Location = New System.Drawing.Point(252, 211)
        Me.label_TipoItem.Name = "label_TipoItem"
        Me.label_TipoItem.Size = New System.Drawing.Size(62, 13)
        Me.label_TipoItem.TabIndex = 270
        Me.label_TipoItem.Text = "Tipo Item"
        '
        'btn_Tipo_Item
        '
        Me.btn_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Item.Location = New System.Drawing.Point(395, 206)
        Me.btn_Tipo_Item.Name = "btn_Tipo_Item"
        Me.btn_Tipo_Item.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Item.TabIndex = 5
        Me.btn_Tipo_Item.Text = "..."
        Me.btn_Tipo_Item.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Item.UseVisualStyleBackColor = True
        '
        'lbl_Tipo_Item
        '
        Me.lbl_Tipo_Item.AutoSize = True
        Me.lbl_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Item.Location = New System.Drawing.Point(423, 211)
        Me.lbl_Tipo_Item.Name = "lbl_Tipo_Item"
        Me.lbl_Tipo_Item.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Tipo_Item.TabIndex = 271
        Me.lbl_Tipo_Item.Text = "TIPO ITEM"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(224, 235)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 260
        Me.Label3.Text = "Natureza ICMS"
        '
        'txt_Natureza
        '
        Me.txt_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza.Location = New System.Drawing.Point(335, 231)
        Me.txt_Natureza.MaxLength = 6
        Me.txt_Natureza.Name = "txt_Natureza"
        Me.txt_Natureza.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza.TabIndex = 6
        Me.txt_Natureza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza
        '
        Me.btn_Natureza.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza.Location = New System.Drawing.Point(395, 230)
        Me.btn_Natureza.Name = "btn_Natureza"
        Me.btn_Natureza.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza.TabIndex = 7
        Me.btn_Natureza.Text = "..."
        Me.btn_Natureza.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza.UseVisualStyleBackColor = True
        '
        'lbl_Natureza
        '
        Me.lbl_Natureza.AutoSize = True
        Me.lbl_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza.Location = New System.Drawing.Point(423, 235)
        Me.lbl_Natureza.Name = "lbl_Natureza"
        Me.lbl_Natureza.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza.TabIndex = 261
        Me.lbl_Natureza.Text = "NATUREZA"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(789, 14)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 1
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(335, 15)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(454, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 0
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(188, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho do Diretório"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 333)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(896, 406)
        Me.TreeView.TabIndex = 280
        '
        'gb_ExcluirDados
        '
        Me.gb_ExcluirDados.Controls.Add(Me.Label9)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Impressora_Movimento)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Impressora_Movimento)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Impressora_Movimento)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ExecutarExclusaoParcial)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtInicial)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtFinal)
        Me.gb_ExcluirDados.Controls.Add(Me.Label15)
        Me.gb_ExcluirDados.Controls.Add(Me.Label14)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ExecutarExclusao)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.Label6)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Empresa)
        Me.gb_ExcluirDados.Controls.Add(Me.Label10)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Empresa)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Empresa)
        Me.gb_ExcluirDados.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_ExcluirDados.Location = New System.Drawing.Point(0, 333)
        Me.gb_ExcluirDados.Name = "gb_ExcluirDados"
        Me.gb_ExcluirDados.Size = New System.Drawing.Size(896, 189)
        Me.gb_ExcluirDados.TabIndex = 2
        Me.gb_ExcluirDados.TabStop = False
        Me.gb_ExcluirDados.Text = "Excluir Dados"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(204, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 13)
        Me.Label9.TabIndex = 291
        Me.Label9.Text = "Caixa/Impressora"
        '
        'txt_Impressora_Movimento
        '
        Me.txt_Impressora_Movimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Impressora_Movimento.Location = New System.Drawing.Point(335, 108)
        Me.txt_Impressora_Movimento.MaxLength = 6
        Me.txt_Impressora_Movimento.Name = "txt_Impressora_Movimento"
        Me.txt_Impressora_Movimento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Impressora_Movimento.TabIndex = 6
        Me.txt_Impressora_Movimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Impressora_Movimento
        '
        Me.btn_Impressora_Movimento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Impressora_Movimento.Location = New System.Drawing.Point(395, 107)
        Me.btn_Impressora_Movimento.Name = "btn_Impressora_Movimento"
        Me.btn_Impressora_Movimento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Impressora_Movimento.TabIndex = 7
        Me.btn_Impressora_Movimento.Text = "..."
        Me.btn_Impressora_Movimento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Impressora_Movimento.UseVisualStyleBackColor = True
        '
        'lbl_Impressora_Movimento
        '
        Me.lbl_Impressora_Movimento.AutoSize = True
        Me.lbl_Impressora_Movimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Impressora_Movimento.Location = New System.Drawing.Point(423, 112)
        Me.lbl_Impressora_Movimento.Name = "lbl_Impressora_Movimento"
        Me.lbl_Impressora_Movimento.Size = New System.Drawing.Size(81, 13)
        Me.lbl_Impressora_Movimento.TabIndex = 292
        Me.lbl_Impressora_Movimento.Text = "IMPRESSORA"
        '
        'btn_ExecutarExclusaoParcial
        '
        Me.btn_ExecutarExclusaoParcial.Location = New System.Drawing.Point(335, 157)
        Me.btn_ExecutarExclusaoParcial.Name = "btn_ExecutarExclusaoParcial"
        Me.btn_ExecutarExclusaoParcial.Size = New System.Drawing.Size(287, 23)
        Me.btn_ExecutarExclusaoParcial.TabIndex = 9
        Me.btn_ExecutarExclusaoParcial.Text = "Executar Exclusão Somente Cupons Fiscais"
        Me.btn_ExecutarExclusaoParcial.UseVisualStyleBackColor = True
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(335, 60)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 4
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(335, 84)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 5
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(251, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 288
        Me.Label15.Text = "Data Final"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(243, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(71, 13)
        Me.Label14.TabIndex = 287
        Me.Label14.Text = "Data Inicial"
        '
        'btn_ExecutarExclusao
        '
        Me.btn_ExecutarExclusao.Location = New System.Drawing.Point(335, 132)
        Me.btn_ExecutarExclusao.Name = "btn_ExecutarExclusao"
        Me.btn_ExecutarExclusao.Size = New System.Drawing.Size(287, 23)
        Me.btn_ExecutarExclusao.TabIndex = 8
        Me.btn_ExecutarExclusao.Text = "Executar Exclusão Completa dos Dados"
        Me.btn_ExecutarExclusao.UseVisualStyleBackColor = True
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(335, 37)
        Me.txt_Filial.MaxLength = 6
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 2
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(423, 41)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 247
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(395, 36)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 3
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(282, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 246
        Me.Label6.Text = "Filial"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(335, 14)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 0
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(258, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 13)
        Me.Label10.TabIndex = 256
        Me.Label10.Text = "Empresa"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(395, 13)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 1
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(423, 18)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 257
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'cmbTipoPagamento
        '
        Me.cmbTipoPagamento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoPagamento.FormattingEnabled = True
        Me.cmbTipoPagamento.Items.AddRange(New Object() {"Sim", "Não"})
        Me.cmbTipoPagamento.Location = New System.Drawing.Point(335, 63)
        Me.cmbTipoPagamento.Name = "cmbTipoPagamento"
        Me.cmbTipoPagamento.Size = New System.Drawing.Size(131, 21)
        Me.cmbTipoPagamento.TabIndex = 313
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(164, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 13)
        Me.Label2.TabIndex = 314
        Me.Label2.Text = "Tipo Pagamento NF-e/NFC-e"
        '
        'frm_Importar_NFCeSAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(896, 739)
        Me.Controls.Add(Me.gb_ExcluirDados)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_NFCeSAT"
        Me.Tag = "9"
        Me.Text = "Importar NFC-e / CF-e"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.gb_ExcluirDados.ResumeLayout(False)
        Me.gb_ExcluirDados.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
