Partial Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Integracao_Mivorio_Tributario))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnInformacao = New System.Windows.Forms.ToolStripButton()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.btnConexao = New System.Windows.Forms.Button()
        Me.txtConexao = New System.Windows.Forms.TextBox()
        Me.lblConexaoBanco = New System.Windows.Forms.Label()
        Me.grp_Opcoes_Importacao = New System.Windows.Forms.GroupBox()
        Me.ckd_Importacao = New System.Windows.Forms.CheckedListBox()
        Me.grp_Lcto_Contabil = New System.Windows.Forms.GroupBox()
        Me.ckb_Selecionar_Todos = New System.Windows.Forms.CheckBox()
        Me.ckd_Origem_Lcto_Contabil = New System.Windows.Forms.CheckedListBox()
        Me.grp_Opcoes_Exportacao = New System.Windows.Forms.GroupBox()
        Me.ckd_Opcoes = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.lab_Entidade = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.lab_Cupom_Agrupado = New System.Windows.Forms.Label()
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal = New System.Windows.Forms.ComboBox()
        Me.txt_SerieNF = New System.Windows.Forms.TextBox()
        Me.btn_SerieNF = New System.Windows.Forms.Button()
        Me.lbl_SerieNF = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_Processados = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.pnl_Log = New System.Windows.Forms.Panel()
        Me.grb_Log = New System.Windows.Forms.GroupBox()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.grp_Opcoes_Importacao.SuspendLayout()
        Me.grp_Lcto_Contabil.SuspendLayout()
        Me.grp_Opcoes_Exportacao.SuspendLayout()
        Me.pnl_Log.SuspendLayout()
        Me.grb_Log.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btnInformacao, Me.btn_Sair, Me.ProgressBar, Me.ToolStripSeparator2})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(926, 25)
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
        'btnInformacao
        '
        Me.btnInformacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInformacao.Image = CType(resources.GetObject("btnInformacao.Image"), System.Drawing.Image)
        Me.btnInformacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInformacao.Name = "btnInformacao"
        Me.btnInformacao.Size = New System.Drawing.Size(23, 22)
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.btnConexao)
        Me.Panel.Controls.Add(Me.txtConexao)
        Me.Panel.Controls.Add(Me.lblConexaoBanco)
        Me.Panel.Controls.Add(Me.grp_Opcoes_Importacao)
        Me.Panel.Controls.Add(Me.grp_Lcto_Contabil)
        Me.Panel.Controls.Add(Me.grp_Opcoes_Exportacao)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.lbl_Entidade)
        Me.Panel.Controls.Add(Me.btn_Entidade)
        Me.Panel.Controls.Add(Me.lab_Entidade)
        Me.Panel.Controls.Add(Me.txt_Entidade)
        Me.Panel.Controls.Add(Me.lab_Cupom_Agrupado)
        Me.Panel.Controls.Add(Me.cmb_Agrupar_Saidas_Cupom_Fiscal)
        Me.Panel.Controls.Add(Me.txt_SerieNF)
        Me.Panel.Controls.Add(Me.btn_SerieNF)
        Me.Panel.Controls.Add(Me.lbl_SerieNF)
        Me.Panel.Controls.Add(Me.Label10)
        Me.Panel.Controls.Add(Me.txt_Processados)
        Me.Panel.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.Panel.Controls.Add(Me.txt_NrDocumento_Final)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.Label5)
        Me.Panel.Controls.Add(Me.txt_DtInicial)
        Me.Panel.Controls.Add(Me.txt_DtFinal)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.Label15)
        Me.Panel.Controls.Add(Me.Label14)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(926, 577)
        Me.Panel.TabIndex = 1
        '
        'btnConexao
        '
        Me.btnConexao.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConexao.Location = New System.Drawing.Point(256, 53)
        Me.btnConexao.Name = "btnConexao"
        Me.btnConexao.Size = New System.Drawing.Size(25, 23)
        Me.btnConexao.TabIndex = 194
        Me.btnConexao.TabStop = False
        Me.btnConexao.Text = "..."
        Me.btnConexao.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnConexao.UseVisualStyleBackColor = True
        '
        'txtConexao
        '
        Me.txtConexao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConexao.Location = New System.Drawing.Point(195, 54)
        Me.txtConexao.Name = "txtConexao"
        Me.txtConexao.Size = New System.Drawing.Size(60, 21)
        Me.txtConexao.TabIndex = 193
        Me.txtConexao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblConexaoBanco
        '
        Me.lblConexaoBanco.AutoSize = True
        Me.lblConexaoBanco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConexaoBanco.Location = New System.Drawing.Point(283, 57)
        Me.lblConexaoBanco.Name = "lblConexaoBanco"
        Me.lblConexaoBanco.Size = New System.Drawing.Size(114, 13)
        Me.lblConexaoBanco.TabIndex = 192
        Me.lblConexaoBanco.Text = "NÃO CONFIGURADO"
        '
        'grp_Opcoes_Importacao
        '
        Me.grp_Opcoes_Importacao.Controls.Add(Me.ckd_Importacao)
        Me.grp_Opcoes_Importacao.Location = New System.Drawing.Point(612, 225)
        Me.grp_Opcoes_Importacao.Name = "grp_Opcoes_Importacao"
        Me.grp_Opcoes_Importacao.Size = New System.Drawing.Size(290, 346)
        Me.grp_Opcoes_Importacao.TabIndex = 191
        Me.grp_Opcoes_Importacao.TabStop = False
        Me.grp_Opcoes_Importacao.Text = "Opção para Importação"
        '
        'ckd_Importacao
        '
        Me.ckd_Importacao.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ckd_Importacao.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ckd_Importacao.CheckOnClick = True
        Me.ckd_Importacao.FormattingEnabled = True
        Me.ckd_Importacao.Items.AddRange(New Object() {"Histórico Contábil", "Plano de Contas", "Contas a Pagar", "Contas a Receber", "Controle de Tributos"})
        Me.ckd_Importacao.Location = New System.Drawing.Point(12, 20)
        Me.ckd_Importacao.Name = "ckd_Importacao"
        Me.ckd_Importacao.Size = New System.Drawing.Size(266, 192)
        Me.ckd_Importacao.TabIndex = 0
        '
        'grp_Lcto_Contabil
        '
        Me.grp_Lcto_Contabil.Controls.Add(Me.ckb_Selecionar_Todos)
        Me.grp_Lcto_Contabil.Controls.Add(Me.ckd_Origem_Lcto_Contabil)
        Me.grp_Lcto_Contabil.Enabled = False
        Me.grp_Lcto_Contabil.Location = New System.Drawing.Point(316, 225)
        Me.grp_Lcto_Contabil.Name = "grp_Lcto_Contabil"
        Me.grp_Lcto_Contabil.Size = New System.Drawing.Size(290, 346)
        Me.grp_Lcto_Contabil.TabIndex = 190
        Me.grp_Lcto_Contabil.TabStop = False
        Me.grp_Lcto_Contabil.Text = "Origem Lançamentos Contábeis"
        '
        'ckb_Selecionar_Todos
        '
        Me.ckb_Selecionar_Todos.AutoSize = True
        Me.ckb_Selecionar_Todos.Location = New System.Drawing.Point(13, 306)
        Me.ckb_Selecionar_Todos.Name = "ckb_Selecionar_Todos"
        Me.ckb_Selecionar_Todos.Size = New System.Drawing.Size(107, 17)
        Me.ckb_Selecionar_Todos.TabIndex = 1
        Me.ckb_Selecionar_Todos.Text = "Selecionar Todas"
        Me.ckb_Selecionar_Todos.UseVisualStyleBackColor = True
        '
        'ckd_Origem_Lcto_Contabil
        '
        Me.ckd_Origem_Lcto_Contabil.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ckd_Origem_Lcto_Contabil.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ckd_Origem_Lcto_Contabil.CheckOnClick = True
        Me.ckd_Origem_Lcto_Contabil.FormattingEnabled = True
        Me.ckd_Origem_Lcto_Contabil.Items.AddRange(New Object() {"Pessoa Conta Contábil - Cliente", "Pessoa Conta Contábil - Fornecedor", "Nota Fiscal de Venda", "Nota Fiscal de Entrada", "Outras Notas", "Contas a Receber", "Contas a Receber - Baixas", "Contas a Pagar", "Contas a Pagar - Baixas", "Lançamentos Diários", "Transf. Entre Contas Correntes", "Requisição Contabilização", "Movimentação Cheques Recebidos", "Desdobramento de Custos", "Implantação Saldo Inicial", "Conhecimento de Transporte - CT-e", "Ordem de Produção"})
        Me.ckd_Origem_Lcto_Contabil.Location = New System.Drawing.Point(12, 20)
        Me.ckd_Origem_Lcto_Contabil.Name = "ckd_Origem_Lcto_Contabil"
        Me.ckd_Origem_Lcto_Contabil.Size = New System.Drawing.Size(266, 272)
        Me.ckd_Origem_Lcto_Contabil.TabIndex = 0
        '
        'grp_Opcoes_Exportacao
        '
        Me.grp_Opcoes_Exportacao.Controls.Add(Me.ckd_Opcoes)
        Me.grp_Opcoes_Exportacao.Location = New System.Drawing.Point(14, 225)
        Me.grp_Opcoes_Exportacao.Name = "grp_Opcoes_Exportacao"
        Me.grp_Opcoes_Exportacao.Size = New System.Drawing.Size(296, 346)
        Me.grp_Opcoes_Exportacao.TabIndex = 189
        Me.grp_Opcoes_Exportacao.TabStop = False
        Me.grp_Opcoes_Exportacao.Text = "Opções para Exportação"
        '
        'ckd_Opcoes
        '
        Me.ckd_Opcoes.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ckd_Opcoes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ckd_Opcoes.CheckOnClick = True
        Me.ckd_Opcoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckd_Opcoes.FormattingEnabled = True
        Me.ckd_Opcoes.Items.AddRange(New Object() {"Lançamentos Contábeis", "Saídas - Vendas", "Saídas - Outras", "Saídas - Cupons Fiscais", "Saídas - Duplicatas Baixas", "Entradas - Compras", "Entradas - Outras", "Entradas - Duplicatas Baixas", "Inventário", "SPED Registro 1600 (Movimento Transações TEF)", "Produção e Estoque - Consumo Específico", "Produção e Estoque - Estoque Escriturado", "Produção e Estoque - Fracionamento/Mov. Interna", "Produção e Estoque - Ordem de Produção", "Produção e Estoque - Ordem de Produção - Terceiros", "Saídas - Conhecimento de Transporte", "Saídas - SAT/CF-e", "Complementares E111 - E113", "Estoque - Correções Apontamento"})
        Me.ckd_Opcoes.Location = New System.Drawing.Point(13, 20)
        Me.ckd_Opcoes.Name = "ckd_Opcoes"
        Me.ckd_Opcoes.Size = New System.Drawing.Size(277, 320)
        Me.ckd_Opcoes.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(163, 13)
        Me.Label1.TabIndex = 188
        Me.Label1.Text = "Conexão Mivorio Tributário"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(440, 178)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 186
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(413, 173)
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
        Me.lab_Entidade.Location = New System.Drawing.Point(287, 178)
        Me.lab_Entidade.Name = "lab_Entidade"
        Me.lab_Entidade.Size = New System.Drawing.Size(49, 13)
        Me.lab_Entidade.TabIndex = 185
        Me.lab_Entidade.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(352, 174)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 15
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Cupom_Agrupado
        '
        Me.lab_Cupom_Agrupado.AutoSize = True
        Me.lab_Cupom_Agrupado.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lab_Cupom_Agrupado.Location = New System.Drawing.Point(29, 178)
        Me.lab_Cupom_Agrupado.Name = "lab_Cupom_Agrupado"
        Me.lab_Cupom_Agrupado.Size = New System.Drawing.Size(145, 13)
        Me.lab_Cupom_Agrupado.TabIndex = 182
        Me.lab_Cupom_Agrupado.Text = "Agrupar Saídas Cupom Fiscal"
        '
        'cmb_Agrupar_Saidas_Cupom_Fiscal
        '
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.FormattingEnabled = True
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.Location = New System.Drawing.Point(195, 174)
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.Name = "cmb_Agrupar_Saidas_Cupom_Fiscal"
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Agrupar_Saidas_Cupom_Fiscal.TabIndex = 14
        '
        'txt_SerieNF
        '
        Me.txt_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SerieNF.Location = New System.Drawing.Point(195, 126)
        Me.txt_SerieNF.Name = "txt_SerieNF"
        Me.txt_SerieNF.Size = New System.Drawing.Size(60, 21)
        Me.txt_SerieNF.TabIndex = 8
        Me.txt_SerieNF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_SerieNF
        '
        Me.btn_SerieNF.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SerieNF.Location = New System.Drawing.Point(256, 125)
        Me.btn_SerieNF.Name = "btn_SerieNF"
        Me.btn_SerieNF.Size = New System.Drawing.Size(25, 23)
        Me.btn_SerieNF.TabIndex = 9
        Me.btn_SerieNF.TabStop = False
        Me.btn_SerieNF.Text = "..."
        Me.btn_SerieNF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SerieNF.UseVisualStyleBackColor = True
        '
        'lbl_SerieNF
        '
        Me.lbl_SerieNF.AutoSize = True
        Me.lbl_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SerieNF.Location = New System.Drawing.Point(283, 130)
        Me.lbl_SerieNF.Name = "lbl_SerieNF"
        Me.lbl_SerieNF.Size = New System.Drawing.Size(114, 13)
        Me.lbl_SerieNF.TabIndex = 10
        Me.lbl_SerieNF.Text = "SERIE NOTA FISCAL"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(88, 130)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(86, 13)
        Me.Label10.TabIndex = 179
        Me.Label10.Text = "Série Nota Fiscal"
        '
        'txt_Processados
        '
        Me.txt_Processados.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Processados.Location = New System.Drawing.Point(195, 198)
        Me.txt_Processados.Name = "txt_Processados"
        Me.txt_Processados.Size = New System.Drawing.Size(631, 21)
        Me.txt_Processados.TabIndex = 17
        Me.txt_Processados.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(195, 150)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(85, 21)
        Me.txt_NrDocumento_Inicial.TabIndex = 11
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(352, 150)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Final.TabIndex = 13
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(313, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "à"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(73, 154)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 13)
        Me.Label5.TabIndex = 105
        Me.Label5.Text = "Número Documento"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(195, 78)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(195, 102)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(283, 33)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 7
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(256, 29)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 6
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(142, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 97
        Me.Label4.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(195, 30)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 5
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(283, 9)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 4
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(256, 5)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 3
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(118, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 95
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(195, 6)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 2
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(111, 106)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 94
        Me.Label15.Text = "Data Final"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(103, 82)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(71, 13)
        Me.Label14.TabIndex = 93
        Me.Label14.Text = "Data Inicial"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(3, 16)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(920, 196)
        Me.TreeView.TabIndex = 2
        '
        'pnl_Log
        '
        Me.pnl_Log.Controls.Add(Me.grb_Log)
        Me.pnl_Log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Log.Location = New System.Drawing.Point(0, 602)
        Me.pnl_Log.Name = "pnl_Log"
        Me.pnl_Log.Size = New System.Drawing.Size(926, 215)
        Me.pnl_Log.TabIndex = 3
        '
        'grb_Log
        '
        Me.grb_Log.Controls.Add(Me.TreeView)
        Me.grb_Log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grb_Log.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grb_Log.Location = New System.Drawing.Point(0, 0)
        Me.grb_Log.Name = "grb_Log"
        Me.grb_Log.Size = New System.Drawing.Size(926, 215)
        Me.grb_Log.TabIndex = 3
        Me.grb_Log.TabStop = False
        Me.grb_Log.Text = "Log de Integração"
        '
        'frm_Integracao_Mivorio_Tributario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(926, 817)
        Me.Controls.Add(Me.pnl_Log)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Integracao_Mivorio_Tributario"
        Me.Tag = "9"
        Me.Text = "Integração Direta Banco de Dados - Mivorio Tributário"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.grp_Opcoes_Importacao.ResumeLayout(False)
        Me.grp_Lcto_Contabil.ResumeLayout(False)
        Me.grp_Lcto_Contabil.PerformLayout()
        Me.grp_Opcoes_Exportacao.ResumeLayout(False)
        Me.pnl_Log.ResumeLayout(False)
        Me.grb_Log.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
