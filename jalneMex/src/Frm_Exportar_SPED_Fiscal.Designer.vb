Partial Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Exportar_SPED_Fiscal))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.panel_Principal = New System.Windows.Forms.Panel()
        Me.pnl_Caminho_Arquivo = New System.Windows.Forms.Panel()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label_Caminho_Arquivo = New System.Windows.Forms.Label()
        Me.pnl_Versao_Layout = New System.Windows.Forms.Panel()
        Me.Label_Versao_Layout = New System.Windows.Forms.Label()
        Me.cmb_Versao_Layout = New System.Windows.Forms.ComboBox()
        Me.pnl_Tipo_Declaracao = New System.Windows.Forms.Panel()
        Me.Label_Tipo_Declaracao = New System.Windows.Forms.Label()
        Me.cmb_Finalidade = New System.Windows.Forms.ComboBox()
        Me.pnl_Motivo_Apresentacao_Inventario = New System.Windows.Forms.Panel()
        Me.Label_Motivo_Apuracao_Inventario = New System.Windows.Forms.Label()
        Me.cmb_MotivoApresentacaoInventario = New System.Windows.Forms.ComboBox()
        Me.pnl_Periodo_Registro_Inventario = New System.Windows.Forms.Panel()
        Me.txt_DtInventario = New System.Windows.Forms.TextBox()
        Me.Label_Periodo_Registro_Inventario = New System.Windows.Forms.Label()
        Me.pnl_Gerar_Inventario_Estoque_Terceiros = New System.Windows.Forms.Panel()
        Me.Label_Gerar_Inventario_Estoque_Terceiros = New System.Windows.Forms.Label()
        Me.cmb_Gerar_Inventario_Estoque_Terceiros = New System.Windows.Forms.ComboBox()
        Me.pnl_Gerar_Inventario = New System.Windows.Forms.Panel()
        Me.Label_Gerar_Registro_Inventario = New System.Windows.Forms.Label()
        Me.cmb_Gerar_Registro_Inventario = New System.Windows.Forms.ComboBox()
        Me.pnl_Filial = New System.Windows.Forms.Panel()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label_Filial = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.pnl_Empresa = New System.Windows.Forms.Panel()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label_Empresa = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.pnl_DtFinal = New System.Windows.Forms.Panel()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label_DtFinal = New System.Windows.Forms.Label()
        Me.pnl_DtInicial = New System.Windows.Forms.Panel()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.Label_DtInicial = New System.Windows.Forms.Label()
        Me.panel_Treeview = New System.Windows.Forms.Panel()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.bar_Menu.SuspendLayout()
        Me.panel_Principal.SuspendLayout()
        Me.pnl_Caminho_Arquivo.SuspendLayout()
        Me.pnl_Versao_Layout.SuspendLayout()
        Me.pnl_Tipo_Declaracao.SuspendLayout()
        Me.pnl_Motivo_Apresentacao_Inventario.SuspendLayout()
        Me.pnl_Periodo_Registro_Inventario.SuspendLayout()
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.SuspendLayout()
        Me.pnl_Gerar_Inventario.SuspendLayout()
        Me.pnl_Filial.SuspendLayout()
        Me.pnl_Empresa.SuspendLayout()
        Me.pnl_DtFinal.SuspendLayout()
        Me.pnl_DtInicial.SuspendLayout()
        Me.panel_Treeview.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1065, 27)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(29, 24)
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(29, 24)
        Me.btn_Executar.ToolTipText = "Gerar Arquivo - F11"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(29, 24)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(400, 27)
        Me.ProgressBar.Visible = False
        '
        'panel_Principal
        '
        Me.panel_Principal.Controls.Add(Me.pnl_Caminho_Arquivo)
        Me.panel_Principal.Controls.Add(Me.pnl_Versao_Layout)
        Me.panel_Principal.Controls.Add(Me.pnl_Tipo_Declaracao)
        Me.panel_Principal.Controls.Add(Me.pnl_Motivo_Apresentacao_Inventario)
        Me.panel_Principal.Controls.Add(Me.pnl_Periodo_Registro_Inventario)
        Me.panel_Principal.Controls.Add(Me.pnl_Gerar_Inventario_Estoque_Terceiros)
        Me.panel_Principal.Controls.Add(Me.pnl_Gerar_Inventario)
        Me.panel_Principal.Controls.Add(Me.pnl_Filial)
        Me.panel_Principal.Controls.Add(Me.pnl_Empresa)
        Me.panel_Principal.Controls.Add(Me.pnl_DtFinal)
        Me.panel_Principal.Controls.Add(Me.pnl_DtInicial)
        Me.panel_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.panel_Principal.Location = New System.Drawing.Point(0, 27)
        Me.panel_Principal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.panel_Principal.Name = "panel_Principal"
        Me.panel_Principal.Size = New System.Drawing.Size(1065, 337)
        Me.panel_Principal.TabIndex = 3
        '
        'pnl_Caminho_Arquivo
        '
        Me.pnl_Caminho_Arquivo.Controls.Add(Me.btn_PesqArquivo)
        Me.pnl_Caminho_Arquivo.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.pnl_Caminho_Arquivo.Controls.Add(Me.Label_Caminho_Arquivo)
        Me.pnl_Caminho_Arquivo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Caminho_Arquivo.Location = New System.Drawing.Point(0, 300)
        Me.pnl_Caminho_Arquivo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Caminho_Arquivo.Name = "pnl_Caminho_Arquivo"
        Me.pnl_Caminho_Arquivo.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Caminho_Arquivo.TabIndex = 231
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(920, 1)
        Me.btn_PesqArquivo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(33, 28)
        Me.btn_PesqArquivo.TabIndex = 102
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(331, 2)
        Me.txt_Caminho_Arquivo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(592, 24)
        Me.txt_Caminho_Arquivo.TabIndex = 101
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label_Caminho_Arquivo
        '
        Me.Label_Caminho_Arquivo.AutoSize = True
        Me.Label_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Caminho_Arquivo.Location = New System.Drawing.Point(144, 6)
        Me.Label_Caminho_Arquivo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Caminho_Arquivo.Name = "Label_Caminho_Arquivo"
        Me.Label_Caminho_Arquivo.Size = New System.Drawing.Size(149, 17)
        Me.Label_Caminho_Arquivo.TabIndex = 103
        Me.Label_Caminho_Arquivo.Text = "Caminho do Arquivo"
        '
        'pnl_Versao_Layout
        '
        Me.pnl_Versao_Layout.Controls.Add(Me.Label_Versao_Layout)
        Me.pnl_Versao_Layout.Controls.Add(Me.cmb_Versao_Layout)
        Me.pnl_Versao_Layout.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Versao_Layout.Location = New System.Drawing.Point(0, 270)
        Me.pnl_Versao_Layout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Versao_Layout.Name = "pnl_Versao_Layout"
        Me.pnl_Versao_Layout.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Versao_Layout.TabIndex = 230
        '
        'Label_Versao_Layout
        '
        Me.Label_Versao_Layout.AutoSize = True
        Me.Label_Versao_Layout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Versao_Layout.Location = New System.Drawing.Point(164, 6)
        Me.Label_Versao_Layout.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Versao_Layout.Name = "Label_Versao_Layout"
        Me.Label_Versao_Layout.Size = New System.Drawing.Size(130, 17)
        Me.Label_Versao_Layout.TabIndex = 131
        Me.Label_Versao_Layout.Text = "Versão do Layout"
        '
        'cmb_Versao_Layout
        '
        Me.cmb_Versao_Layout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Versao_Layout.FormattingEnabled = True
        Me.cmb_Versao_Layout.Items.AddRange(New Object() {"2020", "2021", "2022", "2023", "2024", "2025", "2026"})
        Me.cmb_Versao_Layout.Location = New System.Drawing.Point(331, 2)
        Me.cmb_Versao_Layout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmb_Versao_Layout.Name = "cmb_Versao_Layout"
        Me.cmb_Versao_Layout.Size = New System.Drawing.Size(114, 24)
        Me.cmb_Versao_Layout.TabIndex = 130
        '
        'pnl_Tipo_Declaracao
        '
        Me.pnl_Tipo_Declaracao.Controls.Add(Me.Label_Tipo_Declaracao)
        Me.pnl_Tipo_Declaracao.Controls.Add(Me.cmb_Finalidade)
        Me.pnl_Tipo_Declaracao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tipo_Declaracao.Location = New System.Drawing.Point(0, 240)
        Me.pnl_Tipo_Declaracao.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Tipo_Declaracao.Name = "pnl_Tipo_Declaracao"
        Me.pnl_Tipo_Declaracao.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Tipo_Declaracao.TabIndex = 229
        '
        'Label_Tipo_Declaracao
        '
        Me.Label_Tipo_Declaracao.AutoSize = True
        Me.Label_Tipo_Declaracao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Tipo_Declaracao.Location = New System.Drawing.Point(152, 6)
        Me.Label_Tipo_Declaracao.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Tipo_Declaracao.Name = "Label_Tipo_Declaracao"
        Me.Label_Tipo_Declaracao.Size = New System.Drawing.Size(137, 17)
        Me.Label_Tipo_Declaracao.TabIndex = 129
        Me.Label_Tipo_Declaracao.Text = "Tipo de Declaração"
        '
        'cmb_Finalidade
        '
        Me.cmb_Finalidade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Finalidade.FormattingEnabled = True
        Me.cmb_Finalidade.Items.AddRange(New Object() {"Original", "Retificadora"})
        Me.cmb_Finalidade.Location = New System.Drawing.Point(331, 2)
        Me.cmb_Finalidade.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmb_Finalidade.Name = "cmb_Finalidade"
        Me.cmb_Finalidade.Size = New System.Drawing.Size(114, 24)
        Me.cmb_Finalidade.TabIndex = 128
        '
        'pnl_Motivo_Apresentacao_Inventario
        '
        Me.pnl_Motivo_Apresentacao_Inventario.Controls.Add(Me.Label_Motivo_Apuracao_Inventario)
        Me.pnl_Motivo_Apresentacao_Inventario.Controls.Add(Me.cmb_MotivoApresentacaoInventario)
        Me.pnl_Motivo_Apresentacao_Inventario.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Motivo_Apresentacao_Inventario.Location = New System.Drawing.Point(0, 210)
        Me.pnl_Motivo_Apresentacao_Inventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Motivo_Apresentacao_Inventario.Name = "pnl_Motivo_Apresentacao_Inventario"
        Me.pnl_Motivo_Apresentacao_Inventario.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Motivo_Apresentacao_Inventario.TabIndex = 228
        '
        'Label_Motivo_Apuracao_Inventario
        '
        Me.Label_Motivo_Apuracao_Inventario.AutoSize = True
        Me.Label_Motivo_Apuracao_Inventario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Motivo_Apuracao_Inventario.Location = New System.Drawing.Point(49, 6)
        Me.Label_Motivo_Apuracao_Inventario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Motivo_Apuracao_Inventario.Name = "Label_Motivo_Apuracao_Inventario"
        Me.Label_Motivo_Apuracao_Inventario.Size = New System.Drawing.Size(231, 17)
        Me.Label_Motivo_Apuracao_Inventario.TabIndex = 133
        Me.Label_Motivo_Apuracao_Inventario.Text = "Motivo Apresentação Inventário"
        '
        'cmb_MotivoApresentacaoInventario
        '
        Me.cmb_MotivoApresentacaoInventario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_MotivoApresentacaoInventario.FormattingEnabled = True
        Me.cmb_MotivoApresentacaoInventario.Items.AddRange(New Object() {"01 – No final no período", "02 – Na mudança de forma de tributação da mercadoria (ICMS)", "03 – Na solicitação da baixa cadastral, paralisação temporária e outras situações", "04 – Na alteração de regime de pagamento – condição do contribuinte", "05 – Por determinação dos fiscos"})
        Me.cmb_MotivoApresentacaoInventario.Location = New System.Drawing.Point(331, 2)
        Me.cmb_MotivoApresentacaoInventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmb_MotivoApresentacaoInventario.Name = "cmb_MotivoApresentacaoInventario"
        Me.cmb_MotivoApresentacaoInventario.Size = New System.Drawing.Size(620, 24)
        Me.cmb_MotivoApresentacaoInventario.TabIndex = 132
        '
        'pnl_Periodo_Registro_Inventario
        '
        Me.pnl_Periodo_Registro_Inventario.Controls.Add(Me.txt_DtInventario)
        Me.pnl_Periodo_Registro_Inventario.Controls.Add(Me.Label_Periodo_Registro_Inventario)
        Me.pnl_Periodo_Registro_Inventario.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Periodo_Registro_Inventario.Location = New System.Drawing.Point(0, 180)
        Me.pnl_Periodo_Registro_Inventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Periodo_Registro_Inventario.Name = "pnl_Periodo_Registro_Inventario"
        Me.pnl_Periodo_Registro_Inventario.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Periodo_Registro_Inventario.TabIndex = 227
        '
        'txt_DtInventario
        '
        Me.txt_DtInventario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInventario.Location = New System.Drawing.Point(331, 2)
        Me.txt_DtInventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_DtInventario.Name = "txt_DtInventario"
        Me.txt_DtInventario.Size = New System.Drawing.Size(114, 24)
        Me.txt_DtInventario.TabIndex = 126
        Me.txt_DtInventario.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Periodo_Registro_Inventario
        '
        Me.Label_Periodo_Registro_Inventario.AutoSize = True
        Me.Label_Periodo_Registro_Inventario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Periodo_Registro_Inventario.Location = New System.Drawing.Point(63, 6)
        Me.Label_Periodo_Registro_Inventario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Periodo_Registro_Inventario.Name = "Label_Periodo_Registro_Inventario"
        Me.Label_Periodo_Registro_Inventario.Size = New System.Drawing.Size(222, 17)
        Me.Label_Periodo_Registro_Inventario.TabIndex = 127
        Me.Label_Periodo_Registro_Inventario.Text = "Periodo Registro do Inventário"
        '
        'pnl_Gerar_Inventario_Estoque_Terceiros
        '
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Controls.Add(Me.Label_Gerar_Inventario_Estoque_Terceiros)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Controls.Add(Me.cmb_Gerar_Inventario_Estoque_Terceiros)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Location = New System.Drawing.Point(0, 150)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Name = "pnl_Gerar_Inventario_Estoque_Terceiros"
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.TabIndex = 226
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.Visible = False
        '
        'Label_Gerar_Inventario_Estoque_Terceiros
        '
        Me.Label_Gerar_Inventario_Estoque_Terceiros.AutoSize = True
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Location = New System.Drawing.Point(29, 6)
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Name = "Label_Gerar_Inventario_Estoque_Terceiros"
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Size = New System.Drawing.Size(251, 17)
        Me.Label_Gerar_Inventario_Estoque_Terceiros.TabIndex = 127
        Me.Label_Gerar_Inventario_Estoque_Terceiros.Text = "Gerar Inventário Estoque Terceiros"
        '
        'cmb_Gerar_Inventario_Estoque_Terceiros
        '
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.FormattingEnabled = True
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.Location = New System.Drawing.Point(331, 2)
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.Name = "cmb_Gerar_Inventario_Estoque_Terceiros"
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.Size = New System.Drawing.Size(114, 24)
        Me.cmb_Gerar_Inventario_Estoque_Terceiros.TabIndex = 126
        '
        'pnl_Gerar_Inventario
        '
        Me.pnl_Gerar_Inventario.Controls.Add(Me.Label_Gerar_Registro_Inventario)
        Me.pnl_Gerar_Inventario.Controls.Add(Me.cmb_Gerar_Registro_Inventario)
        Me.pnl_Gerar_Inventario.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Gerar_Inventario.Location = New System.Drawing.Point(0, 120)
        Me.pnl_Gerar_Inventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Gerar_Inventario.Name = "pnl_Gerar_Inventario"
        Me.pnl_Gerar_Inventario.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Gerar_Inventario.TabIndex = 225
        '
        'Label_Gerar_Registro_Inventario
        '
        Me.Label_Gerar_Registro_Inventario.AutoSize = True
        Me.Label_Gerar_Registro_Inventario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Gerar_Registro_Inventario.Location = New System.Drawing.Point(77, 6)
        Me.Label_Gerar_Registro_Inventario.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Gerar_Registro_Inventario.Name = "Label_Gerar_Registro_Inventario"
        Me.Label_Gerar_Registro_Inventario.Size = New System.Drawing.Size(206, 17)
        Me.Label_Gerar_Registro_Inventario.TabIndex = 125
        Me.Label_Gerar_Registro_Inventario.Text = "Gerar Registro de Inventário"
        '
        'cmb_Gerar_Registro_Inventario
        '
        Me.cmb_Gerar_Registro_Inventario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Gerar_Registro_Inventario.FormattingEnabled = True
        Me.cmb_Gerar_Registro_Inventario.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Gerar_Registro_Inventario.Location = New System.Drawing.Point(331, 2)
        Me.cmb_Gerar_Registro_Inventario.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmb_Gerar_Registro_Inventario.Name = "cmb_Gerar_Registro_Inventario"
        Me.cmb_Gerar_Registro_Inventario.Size = New System.Drawing.Size(114, 24)
        Me.cmb_Gerar_Registro_Inventario.TabIndex = 124
        '
        'pnl_Filial
        '
        Me.pnl_Filial.Controls.Add(Me.lbl_Filial)
        Me.pnl_Filial.Controls.Add(Me.btn_Filial)
        Me.pnl_Filial.Controls.Add(Me.Label_Filial)
        Me.pnl_Filial.Controls.Add(Me.txt_Filial)
        Me.pnl_Filial.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Filial.Location = New System.Drawing.Point(0, 90)
        Me.pnl_Filial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Filial.Name = "pnl_Filial"
        Me.pnl_Filial.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Filial.TabIndex = 224
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(451, 10)
        Me.lbl_Filial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(56, 17)
        Me.lbl_Filial.TabIndex = 102
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(412, 1)
        Me.btn_Filial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(33, 28)
        Me.btn_Filial.TabIndex = 100
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label_Filial
        '
        Me.Label_Filial.AutoSize = True
        Me.Label_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Filial.Location = New System.Drawing.Point(261, 6)
        Me.Label_Filial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Filial.Name = "Label_Filial"
        Me.Label_Filial.Size = New System.Drawing.Size(36, 17)
        Me.Label_Filial.TabIndex = 101
        Me.Label_Filial.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(331, 2)
        Me.txt_Filial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(84, 24)
        Me.txt_Filial.TabIndex = 99
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Empresa
        '
        Me.pnl_Empresa.Controls.Add(Me.lbl_Empresa)
        Me.pnl_Empresa.Controls.Add(Me.btn_Empresa)
        Me.pnl_Empresa.Controls.Add(Me.Label_Empresa)
        Me.pnl_Empresa.Controls.Add(Me.txt_Empresa)
        Me.pnl_Empresa.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Empresa.Location = New System.Drawing.Point(0, 60)
        Me.pnl_Empresa.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_Empresa.Name = "pnl_Empresa"
        Me.pnl_Empresa.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_Empresa.TabIndex = 223
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(451, 10)
        Me.lbl_Empresa.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(76, 17)
        Me.lbl_Empresa.TabIndex = 100
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(412, 1)
        Me.btn_Empresa.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(33, 28)
        Me.btn_Empresa.TabIndex = 98
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label_Empresa
        '
        Me.Label_Empresa.AutoSize = True
        Me.Label_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Empresa.Location = New System.Drawing.Point(229, 6)
        Me.Label_Empresa.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_Empresa.Name = "Label_Empresa"
        Me.Label_Empresa.Size = New System.Drawing.Size(68, 17)
        Me.Label_Empresa.TabIndex = 99
        Me.Label_Empresa.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(331, 2)
        Me.txt_Empresa.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(84, 24)
        Me.txt_Empresa.TabIndex = 97
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_DtFinal
        '
        Me.pnl_DtFinal.Controls.Add(Me.txt_DtFinal)
        Me.pnl_DtFinal.Controls.Add(Me.Label_DtFinal)
        Me.pnl_DtFinal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_DtFinal.Location = New System.Drawing.Point(0, 30)
        Me.pnl_DtFinal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_DtFinal.Name = "pnl_DtFinal"
        Me.pnl_DtFinal.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_DtFinal.TabIndex = 222
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(331, 2)
        Me.txt_DtFinal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(114, 24)
        Me.txt_DtFinal.TabIndex = 95
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_DtFinal
        '
        Me.Label_DtFinal.AutoSize = True
        Me.Label_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DtFinal.Location = New System.Drawing.Point(220, 6)
        Me.Label_DtFinal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_DtFinal.Name = "Label_DtFinal"
        Me.Label_DtFinal.Size = New System.Drawing.Size(75, 17)
        Me.Label_DtFinal.TabIndex = 96
        Me.Label_DtFinal.Text = "Data Final"
        '
        'pnl_DtInicial
        '
        Me.pnl_DtInicial.Controls.Add(Me.txt_DtInicial)
        Me.pnl_DtInicial.Controls.Add(Me.Label_DtInicial)
        Me.pnl_DtInicial.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_DtInicial.Location = New System.Drawing.Point(0, 0)
        Me.pnl_DtInicial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnl_DtInicial.Name = "pnl_DtInicial"
        Me.pnl_DtInicial.Size = New System.Drawing.Size(1065, 30)
        Me.pnl_DtInicial.TabIndex = 221
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(331, 2)
        Me.txt_DtInicial.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(114, 24)
        Me.txt_DtInicial.TabIndex = 94
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_DtInicial
        '
        Me.Label_DtInicial.AutoSize = True
        Me.Label_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_DtInicial.Location = New System.Drawing.Point(209, 6)
        Me.Label_DtInicial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_DtInicial.Name = "Label_DtInicial"
        Me.Label_DtInicial.Size = New System.Drawing.Size(84, 17)
        Me.Label_DtInicial.TabIndex = 95
        Me.Label_DtInicial.Text = "Data Inicial"
        '
        'panel_Treeview
        '
        Me.panel_Treeview.Controls.Add(Me.TreeView)
        Me.panel_Treeview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panel_Treeview.Location = New System.Drawing.Point(0, 364)
        Me.panel_Treeview.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.panel_Treeview.Name = "panel_Treeview"
        Me.panel_Treeview.Size = New System.Drawing.Size(1065, 283)
        Me.panel_Treeview.TabIndex = 4
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 0)
        Me.TreeView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(1065, 283)
        Me.TreeView.TabIndex = 12
        '
        'frm_Exportar_SPED_Fiscal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1065, 647)
        Me.Controls.Add(Me.panel_Treeview)
        Me.Controls.Add(Me.panel_Principal)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "frm_Exportar_SPED_Fiscal"
        Me.Tag = "9"
        Me.Text = "Geração SPED Fiscal"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.panel_Principal.ResumeLayout(False)
        Me.pnl_Caminho_Arquivo.ResumeLayout(False)
        Me.pnl_Caminho_Arquivo.PerformLayout()
        Me.pnl_Versao_Layout.ResumeLayout(False)
        Me.pnl_Versao_Layout.PerformLayout()
        Me.pnl_Tipo_Declaracao.ResumeLayout(False)
        Me.pnl_Tipo_Declaracao.PerformLayout()
        Me.pnl_Motivo_Apresentacao_Inventario.ResumeLayout(False)
        Me.pnl_Motivo_Apresentacao_Inventario.PerformLayout()
        Me.pnl_Periodo_Registro_Inventario.ResumeLayout(False)
        Me.pnl_Periodo_Registro_Inventario.PerformLayout()
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.ResumeLayout(False)
        Me.pnl_Gerar_Inventario_Estoque_Terceiros.PerformLayout()
        Me.pnl_Gerar_Inventario.ResumeLayout(False)
        Me.pnl_Gerar_Inventario.PerformLayout()
        Me.pnl_Filial.ResumeLayout(False)
        Me.pnl_Filial.PerformLayout()
        Me.pnl_Empresa.ResumeLayout(False)
        Me.pnl_Empresa.PerformLayout()
        Me.pnl_DtFinal.ResumeLayout(False)
        Me.pnl_DtFinal.PerformLayout()
        Me.pnl_DtInicial.ResumeLayout(False)
        Me.pnl_DtInicial.PerformLayout()
        Me.panel_Treeview.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
