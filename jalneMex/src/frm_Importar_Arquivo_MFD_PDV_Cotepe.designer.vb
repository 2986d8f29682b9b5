Partial Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Arquivo_MFD_PDV_Cotepe))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ExcluirDados = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Validar_Arquivos = New System.Windows.Forms.ToolStripButton()
        Me.btn_SalvarTreeView = New System.Windows.Forms.ToolStripButton()
        Me.btn_Importar_Arquivo_Auxiliar = New System.Windows.Forms.ToolStripButton()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.cmb_Tipo_Geracao_Arquivo = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cmb_Financeiro_E18 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmb_GeraTransferencia_Caixa = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ = New System.Windows.Forms.ComboBox()
        Me.cmb_ValidaProdutos = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmb_Decimais_ICMS = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmb_Considera_Troco = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmb_DesabiltarTrigger_PDV = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.lab_Entidade = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.lab_Cupom_Agrupado = New System.Windows.Forms.Label()
        Me.cmb_Entidades_COTEPE = New System.Windows.Forms.ComboBox()
        Me.cmb_GeraValenoCaixa = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmb_GeraFinanceiro = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Natureza_ST = New System.Windows.Forms.TextBox()
        Me.btn_Natureza_ST = New System.Windows.Forms.Button()
        Me.lbl_Natureza_ST = New System.Windows.Forms.Label()
        Me.cmb_GeraFinanceiro_TEF = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.txt_Tipo_Item = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btn_Tipo_Item = New System.Windows.Forms.Button()
        Me.lbl_Tipo_Item = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Natureza = New System.Windows.Forms.TextBox()
        Me.btn_Natureza = New System.Windows.Forms.Button()
        Me.lbl_Natureza = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.gb_ExcluirDados = New System.Windows.Forms.GroupBox()
        Me.btn_ExecutarExclusaoParcial = New System.Windows.Forms.Button()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btn_ExecutarExclusao = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_ReducaoZ = New System.Windows.Forms.TextBox()
        Me.btn_ReducaoZ = New System.Windows.Forms.Button()
        Me.lbl_ReducaoZ = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Impressora = New System.Windows.Forms.TextBox()
        Me.btn_Impressora = New System.Windows.Forms.Button()
        Me.lbl_Impressora = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_ExcluirDados.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar, Me.btn_Historico_Alteracoes, Me.ToolStripSeparator2, Me.btn_ExcluirDados, Me.ToolStripSeparator3, Me.btn_Validar_Arquivos, Me.btn_SalvarTreeView, Me.btn_Importar_Arquivo_Auxiliar})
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
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ExcluirDados
        '
        Me.btn_ExcluirDados.CheckOnClick = True
        Me.btn_ExcluirDados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ExcluirDados.Image = CType(resources.GetObject("btn_ExcluirDados.Image"), System.Drawing.Image)
        Me.btn_ExcluirDados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ExcluirDados.Name = "btn_ExcluirDados"
        Me.btn_ExcluirDados.Size = New System.Drawing.Size(23, 22)
        Me.btn_ExcluirDados.Text = "Excluir Movimento"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Validar_Arquivos
        '
        Me.btn_Validar_Arquivos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Validar_Arquivos.Image = CType(resources.GetObject("btn_Validar_Arquivos.Image"), System.Drawing.Image)
        Me.btn_Validar_Arquivos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Validar_Arquivos.Name = "btn_Validar_Arquivos"
        Me.btn_Validar_Arquivos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Validar_Arquivos.ToolTipText = "Validar Arquivos"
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
        'btn_Importar_Arquivo_Auxiliar
        '
        Me.btn_Importar_Arquivo_Auxiliar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Arquivo_Auxiliar.Image = CType(resources.GetObject("btn_Importar_Arquivo_Auxiliar.Image"), System.Drawing.Image)
        Me.btn_Importar_Arquivo_Auxiliar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Arquivo_Auxiliar.Name = "btn_Importar_Arquivo_Auxiliar"
        Me.btn_Importar_Arquivo_Auxiliar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Arquivo_Auxiliar.Text = "ToolStripButton1"
        Me.btn_Importar_Arquivo_Auxiliar.ToolTipText = "Importar Arquivo Auxiliar do Pedido"
        Me.btn_Importar_Arquivo_Auxiliar.Visible = False
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.cmb_Tipo_Geracao_Arquivo)
        Me.Panel.Controls.Add(Me.Label22)
        Me.Panel.Controls.Add(Me.cmb_Financeiro_E18)
        Me.Panel.Controls.Add(Me.Label21)
        Me.Panel.Controls.Add(Me.cmb_GeraTransferencia_Caixa)
        Me.Panel.Controls.Add(Me.Label20)
        Me.Panel.Controls.Add(Me.Label19)
        Me.Panel.Controls.Add(Me.cmb_Considera_Caixa_Movimento_ReducaoZ)
        Me.Panel.Controls.Add(Me.cmb_ValidaProdutos)
        Me.Panel.Controls.Add(Me.Label18)
        Me.Panel.Controls.Add(Me.cmb_Decimais_ICMS)
        Me.Panel.Controls.Add(Me.Label17)
        Me.Panel.Controls.Add(Me.cmb_Considera_Troco)
        Me.Panel.Controls.Add(Me.Label16)
        Me.Panel.Controls.Add(Me.cmb_DesabiltarTrigger_PDV)
        Me.Panel.Controls.Add(Me.Label13)
        Me.Panel.Controls.Add(Me.lbl_Entidade)
        Me.Panel.Controls.Add(Me.btn_Entidade)
        Me.Panel.Controls.Add(Me.lab_Entidade)
        Me.Panel.Controls.Add(Me.txt_Entidade)
        Me.Panel.Controls.Add(Me.lab_Cupom_Agrupado)
        Me.Panel.Controls.Add(Me.cmb_Entidades_COTEPE)
        Me.Panel.Controls.Add(Me.cmb_GeraValenoCaixa)
        Me.Panel.Controls.Add(Me.Label10)
        Me.Panel.Controls.Add(Me.cmb_GeraFinanceiro)
        Me.Panel.Controls.Add(Me.Label8)
        Me.Panel.Controls.Add(Me.Label7)
        Me.Panel.Controls.Add(Me.txt_Natureza_ST)
        Me.Panel.Controls.Add(Me.btn_Natureza_ST)
        Me.Panel.Controls.Add(Me.lbl_Natureza_ST)
        Me.Panel.Controls.Add(Me.cmb_GeraFinanceiro_TEF)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.txt_SubGrupo)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.btn_SubGrupo)
        Me.Panel.Controls.Add(Me.lbl_SubGrupo)
        Me.Panel.Controls.Add(Me.txt_Tipo_Item)
        Me.Panel.Controls.Add(Me.Label12)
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
        Me.Panel.Size = New System.Drawing.Size(896, 443)
        Me.Panel.TabIndex = 1
        '
        'cmb_Tipo_Geracao_Arquivo
        '
        Me.cmb_Tipo_Geracao_Arquivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tipo_Geracao_Arquivo.FormattingEnabled = True
        Me.cmb_Tipo_Geracao_Arquivo.Items.AddRange(New Object() {"0 - PDV/Cupons", "1 - Cupons/Pedidos"})
        Me.cmb_Tipo_Geracao_Arquivo.Location = New System.Drawing.Point(335, 38)
        Me.cmb_Tipo_Geracao_Arquivo.Name = "cmb_Tipo_Geracao_Arquivo"
        Me.cmb_Tipo_Geracao_Arquivo.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Tipo_Geracao_Arquivo.TabIndex = 301
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(169, 41)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(145, 13)
        Me.Label22.TabIndex = 302
        Me.Label22.Text = "Tipo Geração do Arquivo"
        '
        'cmb_Financeiro_E18
        '
        Me.cmb_Financeiro_E18.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Financeiro_E18.FormattingEnabled = True
        Me.cmb_Financeiro_E18.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Financeiro_E18.Location = New System.Drawing.Point(335, 411)
        Me.cmb_Financeiro_E18.Name = "cmb_Financeiro_E18"
        Me.cmb_Financeiro_E18.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Financeiro_E18.TabIndex = 299
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(54, 415)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(260, 13)
        Me.Label21.TabIndex = 300
        Me.Label21.Text = "Gerar Contas à Receber do E18 (Resumo Totalizado)"
        '
        'cmb_GeraTransferencia_Caixa
        '
        Me.cmb_GeraTransferencia_Caixa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraTransferencia_Caixa.FormattingEnabled = True
        Me.cmb_GeraTransferencia_Caixa.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_GeraTransferencia_Caixa.Location = New System.Drawing.Point(335, 387)
        Me.cmb_GeraTransferencia_Caixa.Name = "cmb_GeraTransferencia_Caixa"
        Me.cmb_GeraTransferencia_Caixa.Size = New System.Drawing.Size(131, 21)
        Me.cmb_GeraTransferencia_Caixa.TabIndex = 297
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(11, 391)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(303, 13)
        Me.Label20.TabIndex = 298
        Me.Label20.Text = "Gerar Transferência Automática do caixa ECF para Caixa Filial"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label19.Location = New System.Drawing.Point(88, 226)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(226, 13)
        Me.Label19.TabIndex = 296
        Me.Label19.Text = "Considerar Data Caixa = Movimento Redução"
        '
        'cmb_Considera_Caixa_Movimento_ReducaoZ
        '
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.FormattingEnabled = True
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.Location = New System.Drawing.Point(335, 222)
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.Name = "cmb_Considera_Caixa_Movimento_ReducaoZ"
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Considera_Caixa_Movimento_ReducaoZ.TabIndex = 13
        '
        'cmb_ValidaProdutos
        '
        Me.cmb_ValidaProdutos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ValidaProdutos.FormattingEnabled = True
        Me.cmb_ValidaProdutos.Items.AddRange(New Object() {"Código do Produto", "Código de Barras"})
        Me.cmb_ValidaProdutos.Location = New System.Drawing.Point(335, 363)
        Me.cmb_ValidaProdutos.Name = "cmb_ValidaProdutos"
        Me.cmb_ValidaProdutos.Size = New System.Drawing.Size(131, 21)
        Me.cmb_ValidaProdutos.TabIndex = 20
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(210, 367)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 13)
        Me.Label18.TabIndex = 294
        Me.Label18.Text = "Validar Produtos por"
        '
        'cmb_Decimais_ICMS
        '
        Me.cmb_Decimais_ICMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Decimais_ICMS.FormattingEnabled = True
        Me.cmb_Decimais_ICMS.Items.AddRange(New Object() {"Duas Casas 0,00", "Três Casas 0,000"})
        Me.cmb_Decimais_ICMS.Location = New System.Drawing.Point(335, 339)
        Me.cmb_Decimais_ICMS.Name = "cmb_Decimais_ICMS"
        Me.cmb_Decimais_ICMS.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Decimais_ICMS.TabIndex = 19
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(132, 343)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(182, 13)
        Me.Label17.TabIndex = 292
        Me.Label17.Text = "Padrão Casas Decimais Calculo ICMS"
        '
        'cmb_Considera_Troco
        '
        Me.cmb_Considera_Troco.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Considera_Troco.FormattingEnabled = True
        Me.cmb_Considera_Troco.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Considera_Troco.Location = New System.Drawing.Point(335, 315)
        Me.cmb_Considera_Troco.Name = "cmb_Considera_Troco"
        Me.cmb_Considera_Troco.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Considera_Troco.TabIndex = 18
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(61, 318)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(253, 13)
        Me.Label16.TabIndex = 290
        Me.Label16.Text = "Considerar Diferença do E21 para E14 como Troco?"
        '
        'cmb_DesabiltarTrigger_PDV
        '
        Me.cmb_DesabiltarTrigger_PDV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_DesabiltarTrigger_PDV.FormattingEnabled = True
        Me.cmb_DesabiltarTrigger_PDV.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_DesabiltarTrigger_PDV.Location = New System.Drawing.Point(335, 292)
        Me.cmb_DesabiltarTrigger_PDV.Name = "cmb_DesabiltarTrigger_PDV"
        Me.cmb_DesabiltarTrigger_PDV.Size = New System.Drawing.Size(131, 21)
        Me.cmb_DesabiltarTrigger_PDV.TabIndex = 17
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(130, 295)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(184, 13)
        Me.Label13.TabIndex = 288
        Me.Label13.Text = "Desabilitar Trigger/Calculos Impostos"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(423, 272)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 286
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(395, 267)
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
        Me.lab_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Entidade.Location = New System.Drawing.Point(265, 272)
        Me.lab_Entidade.Name = "lab_Entidade"
        Me.lab_Entidade.Size = New System.Drawing.Size(49, 13)
        Me.lab_Entidade.TabIndex = 285
        Me.lab_Entidade.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(335, 268)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 15
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Cupom_Agrupado
        '
        Me.lab_Cupom_Agrupado.AutoSize = True
        Me.lab_Cupom_Agrupado.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lab_Cupom_Agrupado.Location = New System.Drawing.Point(147, 248)
        Me.lab_Cupom_Agrupado.Name = "lab_Cupom_Agrupado"
        Me.lab_Cupom_Agrupado.Size = New System.Drawing.Size(167, 13)
        Me.lab_Cupom_Agrupado.TabIndex = 284
        Me.lab_Cupom_Agrupado.Text = "Desconsiderar Entidades COTEPE"
        '
        'cmb_Entidades_COTEPE
        '
        Me.cmb_Entidades_COTEPE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Entidades_COTEPE.FormattingEnabled = True
        Me.cmb_Entidades_COTEPE.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Entidades_COTEPE.Location = New System.Drawing.Point(335, 244)
        Me.cmb_Entidades_COTEPE.Name = "cmb_Entidades_COTEPE"
        Me.cmb_Entidades_COTEPE.Size = New System.Drawing.Size(131, 21)
        Me.cmb_Entidades_COTEPE.TabIndex = 14
        '
        'cmb_GeraValenoCaixa
        '
        Me.cmb_GeraValenoCaixa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraValenoCaixa.FormattingEnabled = True
        Me.cmb_GeraValenoCaixa.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_GeraValenoCaixa.Location = New System.Drawing.Point(335, 200)
        Me.cmb_GeraValenoCaixa.Name = "cmb_GeraValenoCaixa"
        Me.cmb_GeraValenoCaixa.Size = New System.Drawing.Size(131, 21)
        Me.cmb_GeraValenoCaixa.TabIndex = 12
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(164, 203)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(150, 13)
        Me.Label10.TabIndex = 280
        Me.Label10.Text = "Gera V. Refeição no Caixa"
        '
        'cmb_GeraFinanceiro
        '
        Me.cmb_GeraFinanceiro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraFinanceiro.FormattingEnabled = True
        Me.cmb_GeraFinanceiro.Items.AddRange(New Object() {"Sim", "Não"})
        Me.cmb_GeraFinanceiro.Location = New System.Drawing.Point(335, 154)
        Me.cmb_GeraFinanceiro.Name = "cmb_GeraFinanceiro"
        Me.cmb_GeraFinanceiro.Size = New System.Drawing.Size(131, 21)
        Me.cmb_GeraFinanceiro.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(140, 157)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(174, 13)
        Me.Label8.TabIndex = 278
        Me.Label8.Text = "Gera Lançamentos Financeiro"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(207, 135)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 13)
        Me.Label7.TabIndex = 275
        Me.Label7.Text = "Natureza ICMS ST"
        '
        'txt_Natureza_ST
        '
        Me.txt_Natureza_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza_ST.Location = New System.Drawing.Point(335, 131)
        Me.txt_Natureza_ST.MaxLength = 6
        Me.txt_Natureza_ST.Name = "txt_Natureza_ST"
        Me.txt_Natureza_ST.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza_ST.TabIndex = 8
        Me.txt_Natureza_ST.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza_ST
        '
        Me.btn_Natureza_ST.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza_ST.Location = New System.Drawing.Point(395, 130)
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
        Me.lbl_Natureza_ST.Location = New System.Drawing.Point(423, 135)
        Me.lbl_Natureza_ST.Name = "lbl_Natureza_ST"
        Me.lbl_Natureza_ST.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza_ST.TabIndex = 276
        Me.lbl_Natureza_ST.Text = "NATUREZA"
        '
        'cmb_GeraFinanceiro_TEF
        '
        Me.cmb_GeraFinanceiro_TEF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_GeraFinanceiro_TEF.FormattingEnabled = True
        Me.cmb_GeraFinanceiro_TEF.Items.AddRange(New Object() {"Sim", "Não"})
        Me.cmb_GeraFinanceiro_TEF.Location = New System.Drawing.Point(335, 177)
        Me.cmb_GeraFinanceiro_TEF.Name = "cmb_GeraFinanceiro_TEF"
        Me.cmb_GeraFinanceiro_TEF.Size = New System.Drawing.Size(131, 21)
        Me.cmb_GeraFinanceiro_TEF.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(180, 180)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(134, 13)
        Me.Label4.TabIndex = 272
        Me.Label4.Text = "Gera Financeiro do TEF"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(335, 61)
        Me.txt_SubGrupo.MaxLength = 9
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 2
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(252, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 268
        Me.Label2.Text = "SubGrupo"
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(395, 60)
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
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(423, 65)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 269
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'txt_Tipo_Item
        '
        Me.txt_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Item.Location = New System.Drawing.Point(335, 85)
        Me.txt_Tipo_Item.MaxLength = 9
        Me.txt_Tipo_Item.Name = "txt_Tipo_Item"
        Me.txt_Tipo_Item.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Item.TabIndex = 4
        Me.txt_Tipo_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(252, 89)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 13)
        Me.Label12.TabIndex = 270
        Me.Label12.Text = "Tipo Item"
        '
        'btn_Tipo_Item
        '
        Me.btn_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Item.Location = New System.Drawing.Point(395, 84)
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
        Me.lbl_Tipo_Item.Location = New System.Drawing.Point(423, 89)
        Me.lbl_Tipo_Item.Name = "lbl_Tipo_Item"
        Me.lbl_Tipo_Item.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Tipo_Item.TabIndex = 271
        Me.lbl_Tipo_Item.Text = "TIPO ITEM"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(224, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 260
        Me.Label3.Text = "Natureza ICMS"
        '
        'txt_Natureza
        '
        Me.txt_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza.Location = New System.Drawing.Point(335, 108)
        Me.txt_Natureza.MaxLength = 6
        Me.txt_Natureza.Name = "txt_Natureza"
        Me.txt_Natureza.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza.TabIndex = 6
        Me.txt_Natureza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Natureza
        '
        Me.btn_Natureza.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza.Location = New System.Drawing.Point(395, 107)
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
        Me.lbl_Natureza.Location = New System.Drawing.Point(423, 112)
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
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(258, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 256
        Me.Label6.Text = "Empresa"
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
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(282, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 246
        Me.Label5.Text = "Filial"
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
        'gb_ExcluirDados
        '
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ExecutarExclusaoParcial)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtInicial)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_DtFinal)
        Me.gb_ExcluirDados.Controls.Add(Me.Label15)
        Me.gb_ExcluirDados.Controls.Add(Me.Label14)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ExecutarExclusao)
        Me.gb_ExcluirDados.Controls.Add(Me.Label11)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_ReducaoZ)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_ReducaoZ)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_ReducaoZ)
        Me.gb_ExcluirDados.Controls.Add(Me.Label9)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Impressora)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Impressora)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Impressora)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Filial)
        Me.gb_ExcluirDados.Controls.Add(Me.Label5)
        Me.gb_ExcluirDados.Controls.Add(Me.txt_Empresa)
        Me.gb_ExcluirDados.Controls.Add(Me.Label6)
        Me.gb_ExcluirDados.Controls.Add(Me.btn_Empresa)
        Me.gb_ExcluirDados.Controls.Add(Me.lbl_Empresa)
        Me.gb_ExcluirDados.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_ExcluirDados.Location = New System.Drawing.Point(0, 468)
        Me.gb_ExcluirDados.Name = "gb_ExcluirDados"
        Me.gb_ExcluirDados.Size = New System.Drawing.Size(896, 252)
        Me.gb_ExcluirDados.TabIndex = 2
        Me.gb_ExcluirDados.TabStop = False
        Me.gb_ExcluirDados.Text = "Excluir Dados"
        '
        'btn_ExecutarExclusaoParcial
        '
        Me.btn_ExecutarExclusaoParcial.Location = New System.Drawing.Point(335, 188)
        Me.btn_ExecutarExclusaoParcial.Name = "btn_ExecutarExclusaoParcial"
        Me.btn_ExecutarExclusaoParcial.Size = New System.Drawing.Size(287, 23)
        Me.btn_ExecutarExclusaoParcial.TabIndex = 11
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
        Me.btn_ExecutarExclusao.Location = New System.Drawing.Point(335, 163)
        Me.btn_ExecutarExclusao.Name = "btn_ExecutarExclusao"
        Me.btn_ExecutarExclusao.Size = New System.Drawing.Size(287, 23)
        Me.btn_ExecutarExclusao.TabIndex = 10
        Me.btn_ExecutarExclusao.Text = "Executar Exclusão Completa dos Dados"
        Me.btn_ExecutarExclusao.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(256, 135)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 283
        Me.Label11.Text = "Redução Z"
        '
        'txt_ReducaoZ
        '
        Me.txt_ReducaoZ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ReducaoZ.Location = New System.Drawing.Point(335, 131)
        Me.txt_ReducaoZ.MaxLength = 6
        Me.txt_ReducaoZ.Name = "txt_ReducaoZ"
        Me.txt_ReducaoZ.Size = New System.Drawing.Size(60, 21)
        Me.txt_ReducaoZ.TabIndex = 8
        Me.txt_ReducaoZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_ReducaoZ
        '
        Me.btn_ReducaoZ.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ReducaoZ.Location = New System.Drawing.Point(395, 130)
        Me.btn_ReducaoZ.Name = "btn_ReducaoZ"
        Me.btn_ReducaoZ.Size = New System.Drawing.Size(25, 23)
        Me.btn_ReducaoZ.TabIndex = 9
        Me.btn_ReducaoZ.Text = "..."
        Me.btn_ReducaoZ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_ReducaoZ.UseVisualStyleBackColor = True
        '
        'lbl_ReducaoZ
        '
        Me.lbl_ReducaoZ.AutoSize = True
        Me.lbl_ReducaoZ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ReducaoZ.Location = New System.Drawing.Point(423, 135)
        Me.lbl_ReducaoZ.Name = "lbl_ReducaoZ"
        Me.lbl_ReducaoZ.Size = New System.Drawing.Size(70, 13)
        Me.lbl_ReducaoZ.TabIndex = 284
        Me.lbl_ReducaoZ.Text = "REDUÇÃO Z"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(253, 112)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 13)
        Me.Label9.TabIndex = 279
        Me.Label9.Text = "Impressora"
        '
        'txt_Impressora
        '
        Me.txt_Impressora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Impressora.Location = New System.Drawing.Point(335, 108)
        Me.txt_Impressora.MaxLength = 6
        Me.txt_Impressora.Name = "txt_Impressora"
        Me.txt_Impressora.Size = New System.Drawing.Size(60, 21)
        Me.txt_Impressora.TabIndex = 6
        Me.txt_Impressora.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Impressora
        '
        Me.btn_Impressora.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Impressora.Location = New System.Drawing.Point(395, 107)
        Me.btn_Impressora.Name = "btn_Impressora"
        Me.btn_Impressora.Size = New System.Drawing.Size(25, 23)
        Me.btn_Impressora.TabIndex = 7
        Me.btn_Impressora.Text = "..."
        Me.btn_Impressora.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Impressora.UseVisualStyleBackColor = True
        '
        'lbl_Impressora
        '
        Me.lbl_Impressora.AutoSize = True
        Me.lbl_Impressora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Impressora.Location = New System.Drawing.Point(423, 112)
        Me.lbl_Impressora.Name = "lbl_Impressora"
        Me.lbl_Impressora.Size = New System.Drawing.Size(81, 13)
        Me.lbl_Impressora.TabIndex = 280
        Me.lbl_Impressora.Text = "IMPRESSORA"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 720)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(896, 19)
        Me.TreeView.TabIndex = 280
        '
        'frm_Importar_Arquivo_MFD_PDV_Cotepe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(896, 739)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.gb_ExcluirDados)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_Arquivo_MFD_PDV_Cotepe"
        Me.Tag = "9"
        Me.Text = "Importar Arquivo MFD - PDV - COTEPE 17/04"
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
