<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTransmitirMovimentacoesAgrotoxicos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTransmitirMovimentacoesAgrotoxicos))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
        Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.pnlFiltros = New System.Windows.Forms.Panel()
        Me.GroupBox_Exportacao = New System.Windows.Forms.GroupBox()
        Me.cmbTipoExportacao = New System.Windows.Forms.ComboBox()
        Me.lbTipoExportacao = New System.Windows.Forms.Label()
        Me.GroupBox_Filtros = New System.Windows.Forms.GroupBox()
        Me.lblFilial = New System.Windows.Forms.Label()
        Me.lbPeriodoIntervalo = New System.Windows.Forms.Label()
        Me.txtPeriodoFinal = New System.Windows.Forms.TextBox()
        Me.lbDataEmissaoNotaFiscal = New System.Windows.Forms.Label()
        Me.txtDataEmissaoNotaFiscal = New System.Windows.Forms.TextBox()
        Me.cmbTipoOperacao = New System.Windows.Forms.ComboBox()
        Me.lbTipoOperacao = New System.Windows.Forms.Label()
        Me.lbFiliais = New System.Windows.Forms.Label()
        Me.btnFilial = New System.Windows.Forms.Button()
        Me.txtFilial = New System.Windows.Forms.TextBox()
        Me.lbUltimaTransmissao = New System.Windows.Forms.Label()
        Me.txtNumeroNota = New System.Windows.Forms.TextBox()
        Me.lbPeriodo = New System.Windows.Forms.Label()
        Me.txtPeriodo = New System.Windows.Forms.TextBox()
        Me.lbNumeroNota = New System.Windows.Forms.Label()
        Me.txtUltimaTransmissao = New System.Windows.Forms.TextBox()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.dgvMovimentacoes = New System.Windows.Forms.DataGridView()
        Me.pnlErros = New System.Windows.Forms.Panel()
        Me.gbxErrosTransmissao = New System.Windows.Forms.GroupBox()
        Me.rtxtErroResponse = New System.Windows.Forms.RichTextBox()
        Me.X_TRANSMITIR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CodigoLancamento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemLancamento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoMaterial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescricaoMaterial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataOperacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TipoOperacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Operacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NotaFiscal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoEmpresa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoFilial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QuantidadeMovimentada = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoAgrotoxico = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.responseError = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusTransmissao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.pnlFiltros.SuspendLayout()
        Me.GroupBox_Exportacao.SuspendLayout()
        Me.GroupBox_Filtros.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.dgvMovimentacoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlErros.SuspendLayout()
        Me.gbxErrosTransmissao.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Executar, Me.ToolStripSeparator2, Me.btn_Todos, Me.btn_Nenhum, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1808, 25)
        Me.bar_Menu.TabIndex = 1
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.ToolTipText = "Pesquisa"
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Executar.ToolTipText = "Gerar Arquivo - F11"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Todos
        '
        Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
        Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Todos.Name = "btn_Todos"
        Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Todos.ToolTipText = "Selecionar Todos"
        '
        'btn_Nenhum
        '
        Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
        Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nenhum.Name = "btn_Nenhum"
        Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nenhum.ToolTipText = "Desmarcar Todos"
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
        'pnlFiltros
        '
        Me.pnlFiltros.Controls.Add(Me.GroupBox_Exportacao)
        Me.pnlFiltros.Controls.Add(Me.GroupBox_Filtros)
        Me.pnlFiltros.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFiltros.Location = New System.Drawing.Point(0, 25)
        Me.pnlFiltros.Name = "pnlFiltros"
        Me.pnlFiltros.Size = New System.Drawing.Size(1808, 291)
        Me.pnlFiltros.TabIndex = 2
        '
        'GroupBox_Exportacao
        '
        Me.GroupBox_Exportacao.AutoSize = True
        Me.GroupBox_Exportacao.Controls.Add(Me.cmbTipoExportacao)
        Me.GroupBox_Exportacao.Controls.Add(Me.lbTipoExportacao)
        Me.GroupBox_Exportacao.Location = New System.Drawing.Point(30, 14)
        Me.GroupBox_Exportacao.Name = "GroupBox_Exportacao"
        Me.GroupBox_Exportacao.Size = New System.Drawing.Size(716, 66)
        Me.GroupBox_Exportacao.TabIndex = 203
        Me.GroupBox_Exportacao.TabStop = False
        Me.GroupBox_Exportacao.Text = "Exportação"
        '
        'cmbTipoExportacao
        '
        Me.cmbTipoExportacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoExportacao.FormattingEnabled = True
        Me.cmbTipoExportacao.Items.AddRange(New Object() {"Enviar", "Cancelar"})
        Me.cmbTipoExportacao.Location = New System.Drawing.Point(148, 25)
        Me.cmbTipoExportacao.Name = "cmbTipoExportacao"
        Me.cmbTipoExportacao.Size = New System.Drawing.Size(255, 21)
        Me.cmbTipoExportacao.TabIndex = 0
        Me.cmbTipoExportacao.TabStop = False
        '
        'lbTipoExportacao
        '
        Me.lbTipoExportacao.AutoSize = True
        Me.lbTipoExportacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoExportacao.Location = New System.Drawing.Point(40, 28)
        Me.lbTipoExportacao.Name = "lbTipoExportacao"
        Me.lbTipoExportacao.Size = New System.Drawing.Size(88, 13)
        Me.lbTipoExportacao.TabIndex = 171
        Me.lbTipoExportacao.Text = "Tipo Operação"
        '
        'GroupBox_Filtros
        '
        Me.GroupBox_Filtros.AutoSize = True
        Me.GroupBox_Filtros.Controls.Add(Me.lblFilial)
        Me.GroupBox_Filtros.Controls.Add(Me.lbPeriodoIntervalo)
        Me.GroupBox_Filtros.Controls.Add(Me.txtPeriodoFinal)
        Me.GroupBox_Filtros.Controls.Add(Me.lbDataEmissaoNotaFiscal)
        Me.GroupBox_Filtros.Controls.Add(Me.txtDataEmissaoNotaFiscal)
        Me.GroupBox_Filtros.Controls.Add(Me.cmbTipoOperacao)
        Me.GroupBox_Filtros.Controls.Add(Me.lbTipoOperacao)
        Me.GroupBox_Filtros.Controls.Add(Me.lbFiliais)
        Me.GroupBox_Filtros.Controls.Add(Me.btnFilial)
        Me.GroupBox_Filtros.Controls.Add(Me.txtFilial)
        Me.GroupBox_Filtros.Controls.Add(Me.lbUltimaTransmissao)
        Me.GroupBox_Filtros.Controls.Add(Me.txtNumeroNota)
        Me.GroupBox_Filtros.Controls.Add(Me.lbPeriodo)
        Me.GroupBox_Filtros.Controls.Add(Me.txtPeriodo)
        Me.GroupBox_Filtros.Controls.Add(Me.lbNumeroNota)
        Me.GroupBox_Filtros.Controls.Add(Me.txtUltimaTransmissao)
        Me.GroupBox_Filtros.Location = New System.Drawing.Point(30, 86)
        Me.GroupBox_Filtros.Name = "GroupBox_Filtros"
        Me.GroupBox_Filtros.Size = New System.Drawing.Size(716, 187)
        Me.GroupBox_Filtros.TabIndex = 201
        Me.GroupBox_Filtros.TabStop = False
        Me.GroupBox_Filtros.Text = "Filtros"
        '
        'lblFilial
        '
        Me.lblFilial.AutoSize = True
        Me.lblFilial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilial.Location = New System.Drawing.Point(299, 128)
        Me.lblFilial.Name = "lblFilial"
        Me.lblFilial.Size = New System.Drawing.Size(32, 13)
        Me.lblFilial.TabIndex = 214
        Me.lblFilial.Text = "Filial"
        '
        'lbPeriodoIntervalo
        '
        Me.lbPeriodoIntervalo.AutoSize = True
        Me.lbPeriodoIntervalo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodoIntervalo.Location = New System.Drawing.Point(283, 54)
        Me.lbPeriodoIntervalo.Name = "lbPeriodoIntervalo"
        Me.lbPeriodoIntervalo.Size = New System.Drawing.Size(27, 13)
        Me.lbPeriodoIntervalo.TabIndex = 213
        Me.lbPeriodoIntervalo.Text = "Até"
        '
        'txtPeriodoFinal
        '
        Me.txtPeriodoFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPeriodoFinal.Location = New System.Drawing.Point(316, 51)
        Me.txtPeriodoFinal.MaxLength = 6
        Me.txtPeriodoFinal.Name = "txtPeriodoFinal"
        Me.txtPeriodoFinal.Size = New System.Drawing.Size(70, 21)
        Me.txtPeriodoFinal.TabIndex = 212
        Me.txtPeriodoFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbDataEmissaoNotaFiscal
        '
        Me.lbDataEmissaoNotaFiscal.AutoSize = True
        Me.lbDataEmissaoNotaFiscal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDataEmissaoNotaFiscal.Location = New System.Drawing.Point(45, 78)
        Me.lbDataEmissaoNotaFiscal.Name = "lbDataEmissaoNotaFiscal"
        Me.lbDataEmissaoNotaFiscal.Size = New System.Drawing.Size(156, 13)
        Me.lbDataEmissaoNotaFiscal.TabIndex = 211
        Me.lbDataEmissaoNotaFiscal.Text = "Data da Emissão da Nota Fiscal"
        '
        'txtDataEmissaoNotaFiscal
        '
        Me.txtDataEmissaoNotaFiscal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataEmissaoNotaFiscal.Location = New System.Drawing.Point(207, 75)
        Me.txtDataEmissaoNotaFiscal.MaxLength = 6
        Me.txtDataEmissaoNotaFiscal.Name = "txtDataEmissaoNotaFiscal"
        Me.txtDataEmissaoNotaFiscal.Size = New System.Drawing.Size(70, 21)
        Me.txtDataEmissaoNotaFiscal.TabIndex = 210
        Me.txtDataEmissaoNotaFiscal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbTipoOperacao
        '
        Me.cmbTipoOperacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoOperacao.FormattingEnabled = True
        Me.cmbTipoOperacao.Items.AddRange(New Object() {"Todos", "AC - Acerto", "CO - Compra", "DE - Devolução", "TR - Transferência", "US - Uso", "VE - Venda"})
        Me.cmbTipoOperacao.Location = New System.Drawing.Point(207, 147)
        Me.cmbTipoOperacao.Name = "cmbTipoOperacao"
        Me.cmbTipoOperacao.Size = New System.Drawing.Size(255, 21)
        Me.cmbTipoOperacao.TabIndex = 208
        Me.cmbTipoOperacao.TabStop = False
        '
        'lbTipoOperacao
        '
        Me.lbTipoOperacao.AutoSize = True
        Me.lbTipoOperacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTipoOperacao.Location = New System.Drawing.Point(113, 150)
        Me.lbTipoOperacao.Name = "lbTipoOperacao"
        Me.lbTipoOperacao.Size = New System.Drawing.Size(88, 13)
        Me.lbTipoOperacao.TabIndex = 209
        Me.lbTipoOperacao.Text = "Tipo Operação"
        '
        'lbFiliais
        '
        Me.lbFiliais.AutoSize = True
        Me.lbFiliais.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFiliais.Location = New System.Drawing.Point(169, 128)
        Me.lbFiliais.Name = "lbFiliais"
        Me.lbFiliais.Size = New System.Drawing.Size(32, 13)
        Me.lbFiliais.TabIndex = 207
        Me.lbFiliais.Text = "Filial"
        '
        'btnFilial
        '
        Me.btnFilial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFilial.Location = New System.Drawing.Point(268, 122)
        Me.btnFilial.Name = "btnFilial"
        Me.btnFilial.Size = New System.Drawing.Size(25, 23)
        Me.btnFilial.TabIndex = 205
        Me.btnFilial.Text = "..."
        Me.btnFilial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFilial.UseVisualStyleBackColor = True
        '
        'txtFilial
        '
        Me.txtFilial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilial.Location = New System.Drawing.Point(207, 123)
        Me.txtFilial.MaxLength = 6
        Me.txtFilial.Name = "txtFilial"
        Me.txtFilial.Size = New System.Drawing.Size(60, 21)
        Me.txtFilial.TabIndex = 204
        Me.txtFilial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbUltimaTransmissao
        '
        Me.lbUltimaTransmissao.AutoSize = True
        Me.lbUltimaTransmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUltimaTransmissao.Location = New System.Drawing.Point(35, 30)
        Me.lbUltimaTransmissao.Name = "lbUltimaTransmissao"
        Me.lbUltimaTransmissao.Size = New System.Drawing.Size(166, 13)
        Me.lbUltimaTransmissao.TabIndex = 206
        Me.lbUltimaTransmissao.Text = "Data da Ultima Transmissão"
        '
        'txtNumeroNota
        '
        Me.txtNumeroNota.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroNota.Location = New System.Drawing.Point(207, 99)
        Me.txtNumeroNota.MaxLength = 6
        Me.txtNumeroNota.Name = "txtNumeroNota"
        Me.txtNumeroNota.Size = New System.Drawing.Size(70, 21)
        Me.txtNumeroNota.TabIndex = 201
        Me.txtNumeroNota.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbPeriodo
        '
        Me.lbPeriodo.AutoSize = True
        Me.lbPeriodo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPeriodo.Location = New System.Drawing.Point(151, 54)
        Me.lbPeriodo.Name = "lbPeriodo"
        Me.lbPeriodo.Size = New System.Drawing.Size(50, 13)
        Me.lbPeriodo.TabIndex = 202
        Me.lbPeriodo.Text = "Período"
        '
        'txtPeriodo
        '
        Me.txtPeriodo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPeriodo.Location = New System.Drawing.Point(207, 51)
        Me.txtPeriodo.MaxLength = 6
        Me.txtPeriodo.Name = "txtPeriodo"
        Me.txtPeriodo.Size = New System.Drawing.Size(70, 21)
        Me.txtPeriodo.TabIndex = 200
        Me.txtPeriodo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbNumeroNota
        '
        Me.lbNumeroNota.AutoSize = True
        Me.lbNumeroNota.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNumeroNota.Location = New System.Drawing.Point(87, 102)
        Me.lbNumeroNota.Name = "lbNumeroNota"
        Me.lbNumeroNota.Size = New System.Drawing.Size(114, 13)
        Me.lbNumeroNota.TabIndex = 199
        Me.lbNumeroNota.Text = "Número da Nota Fiscal"
        '
        'txtUltimaTransmissao
        '
        Me.txtUltimaTransmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUltimaTransmissao.Location = New System.Drawing.Point(207, 27)
        Me.txtUltimaTransmissao.MaxLength = 6
        Me.txtUltimaTransmissao.Name = "txtUltimaTransmissao"
        Me.txtUltimaTransmissao.Size = New System.Drawing.Size(70, 21)
        Me.txtUltimaTransmissao.TabIndex = 198
        Me.txtUltimaTransmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.dgvMovimentacoes)
        Me.pnlGrid.Controls.Add(Me.pnlErros)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(0, 316)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(1808, 403)
        Me.pnlGrid.TabIndex = 3
        '
        'dgvMovimentacoes
        '
        Me.dgvMovimentacoes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMovimentacoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.X_TRANSMITIR, Me.CodigoLancamento, Me.ItemLancamento, Me.CodigoMaterial, Me.DescricaoMaterial, Me.DataOperacao, Me.TipoOperacao, Me.Operacao, Me.NotaFiscal, Me.CodigoEmpresa, Me.CodigoFilial, Me.QuantidadeMovimentada, Me.CodigoAgrotoxico, Me.responseError, Me.StatusTransmissao})
        Me.dgvMovimentacoes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMovimentacoes.Location = New System.Drawing.Point(0, 0)
        Me.dgvMovimentacoes.Name = "dgvMovimentacoes"
        Me.dgvMovimentacoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMovimentacoes.Size = New System.Drawing.Size(1808, 278)
        Me.dgvMovimentacoes.TabIndex = 0
        '
        'pnlErros
        '
        Me.pnlErros.Controls.Add(Me.gbxErrosTransmissao)
        Me.pnlErros.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlErros.Location = New System.Drawing.Point(0, 278)
        Me.pnlErros.Name = "pnlErros"
        Me.pnlErros.Size = New System.Drawing.Size(1808, 125)
        Me.pnlErros.TabIndex = 3
        '
        'gbxErrosTransmissao
        '
        Me.gbxErrosTransmissao.Controls.Add(Me.rtxtErroResponse)
        Me.gbxErrosTransmissao.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxErrosTransmissao.Location = New System.Drawing.Point(0, 0)
        Me.gbxErrosTransmissao.Name = "gbxErrosTransmissao"
        Me.gbxErrosTransmissao.Size = New System.Drawing.Size(1808, 125)
        Me.gbxErrosTransmissao.TabIndex = 2
        Me.gbxErrosTransmissao.TabStop = False
        Me.gbxErrosTransmissao.Text = " Erros "
        '
        'rtxtErroResponse
        '
        Me.rtxtErroResponse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtErroResponse.Location = New System.Drawing.Point(3, 16)
        Me.rtxtErroResponse.Name = "rtxtErroResponse"
        Me.rtxtErroResponse.ReadOnly = True
        Me.rtxtErroResponse.Size = New System.Drawing.Size(1802, 106)
        Me.rtxtErroResponse.TabIndex = 1
        Me.rtxtErroResponse.Text = ""
        '
        'X_TRANSMITIR
        '
        Me.X_TRANSMITIR.DataPropertyName = "X_TRANSMITIR"
        Me.X_TRANSMITIR.HeaderText = ""
        Me.X_TRANSMITIR.Name = "X_TRANSMITIR"
        Me.X_TRANSMITIR.Width = 30
        '
        'CodigoLancamento
        '
        Me.CodigoLancamento.DataPropertyName = "CodigoLancamento"
        Me.CodigoLancamento.HeaderText = "Lançamento"
        Me.CodigoLancamento.Name = "CodigoLancamento"
        Me.CodigoLancamento.Width = 90
        '
        'ItemLancamento
        '
        Me.ItemLancamento.DataPropertyName = "ItemLancamento"
        Me.ItemLancamento.HeaderText = "Item"
        Me.ItemLancamento.Name = "ItemLancamento"
        Me.ItemLancamento.Width = 90
        '
        'CodigoMaterial
        '
        Me.CodigoMaterial.DataPropertyName = "CodigoMaterial"
        Me.CodigoMaterial.HeaderText = "Cód. Material"
        Me.CodigoMaterial.Name = "CodigoMaterial"
        '
        'DescricaoMaterial
        '
        Me.DescricaoMaterial.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DescricaoMaterial.DataPropertyName = "DescricaoMaterial"
        Me.DescricaoMaterial.HeaderText = "Material"
        Me.DescricaoMaterial.Name = "DescricaoMaterial"
        '
        'DataOperacao
        '
        Me.DataOperacao.DataPropertyName = "DataOperacao"
        Me.DataOperacao.HeaderText = "Data Operação"
        Me.DataOperacao.Name = "DataOperacao"
        Me.DataOperacao.Width = 115
        '
        'TipoOperacao
        '
        Me.TipoOperacao.DataPropertyName = "TipoOperacao"
        Me.TipoOperacao.HeaderText = "Tipo Operação"
        Me.TipoOperacao.Name = "TipoOperacao"
        Me.TipoOperacao.Width = 125
        '
        'Operacao
        '
        Me.Operacao.DataPropertyName = "Operacao"
        Me.Operacao.HeaderText = "Fluxo"
        Me.Operacao.Name = "Operacao"
        '
        'NotaFiscal
        '
        Me.NotaFiscal.DataPropertyName = "NotaFiscal"
        Me.NotaFiscal.HeaderText = "Nota Fiscal"
        Me.NotaFiscal.Name = "NotaFiscal"
        Me.NotaFiscal.Width = 120
        '
        'CodigoEmpresa
        '
        Me.CodigoEmpresa.DataPropertyName = "CodigoEmpresa"
        Me.CodigoEmpresa.HeaderText = "Empresa"
        Me.CodigoEmpresa.Name = "CodigoEmpresa"
        Me.CodigoEmpresa.Width = 90
        '
        'CodigoFilial
        '
        Me.CodigoFilial.DataPropertyName = "CodigoFilial"
        Me.CodigoFilial.HeaderText = "Filial"
        Me.CodigoFilial.Name = "CodigoFilial"
        Me.CodigoFilial.Width = 90
        '
        'QuantidadeMovimentada
        '
        Me.QuantidadeMovimentada.DataPropertyName = "QuantidadeMovimentada"
        Me.QuantidadeMovimentada.HeaderText = "Quantidade"
        Me.QuantidadeMovimentada.Name = "QuantidadeMovimentada"
        '
        'CodigoAgrotoxico
        '
        Me.CodigoAgrotoxico.DataPropertyName = "CodigoAgrotoxico"
        Me.CodigoAgrotoxico.HeaderText = "Cód. Agrotóxico"
        Me.CodigoAgrotoxico.Name = "CodigoAgrotoxico"
        Me.CodigoAgrotoxico.Width = 110
        '
        'responseError
        '
        Me.responseError.DataPropertyName = "responseError"
        Me.responseError.HeaderText = "responseError"
        Me.responseError.Name = "responseError"
        Me.responseError.Visible = False
        '
        'StatusTransmissao
        '
        Me.StatusTransmissao.DataPropertyName = "StatusTransmissao"
        DataGridViewCellStyle1.NullValue = "0"
        Me.StatusTransmissao.DefaultCellStyle = DataGridViewCellStyle1
        Me.StatusTransmissao.HeaderText = "StatusTransmissao"
        Me.StatusTransmissao.Name = "StatusTransmissao"
        Me.StatusTransmissao.Visible = False
        '
        'FrmTransmitirMovimentacoesAgrotoxicos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1808, 719)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlFiltros)
        Me.Controls.Add(Me.bar_Menu)
        Me.Name = "FrmTransmitirMovimentacoesAgrotoxicos"
        Me.Text = "Transmitir Movimentações Agrotoxicos"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.pnlFiltros.ResumeLayout(False)
        Me.pnlFiltros.PerformLayout()
        Me.GroupBox_Exportacao.ResumeLayout(False)
        Me.GroupBox_Exportacao.PerformLayout()
        Me.GroupBox_Filtros.ResumeLayout(False)
        Me.GroupBox_Filtros.PerformLayout()
        Me.pnlGrid.ResumeLayout(False)
        CType(Me.dgvMovimentacoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlErros.ResumeLayout(False)
        Me.gbxErrosTransmissao.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents pnlFiltros As System.Windows.Forms.Panel
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents dgvMovimentacoes As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox_Filtros As System.Windows.Forms.GroupBox
    Friend WithEvents lbFiliais As System.Windows.Forms.Label
    Friend WithEvents btnFilial As System.Windows.Forms.Button
    Friend WithEvents txtFilial As System.Windows.Forms.TextBox
    Friend WithEvents lbUltimaTransmissao As System.Windows.Forms.Label
    Friend WithEvents txtNumeroNota As System.Windows.Forms.TextBox
    Friend WithEvents lbPeriodo As System.Windows.Forms.Label
    Friend WithEvents txtPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents lbNumeroNota As System.Windows.Forms.Label
    Friend WithEvents txtUltimaTransmissao As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox_Exportacao As System.Windows.Forms.GroupBox
    Friend WithEvents cmbTipoExportacao As System.Windows.Forms.ComboBox
    Friend WithEvents lbTipoExportacao As System.Windows.Forms.Label
    Friend WithEvents cmbTipoOperacao As Windows.Forms.ComboBox
    Friend WithEvents lbTipoOperacao As Windows.Forms.Label
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Nenhum As Windows.Forms.ToolStripButton
    Friend WithEvents btn_Todos As Windows.Forms.ToolStripButton
    Friend WithEvents lbDataEmissaoNotaFiscal As Windows.Forms.Label
    Friend WithEvents txtDataEmissaoNotaFiscal As Windows.Forms.TextBox
    Friend WithEvents gbxErrosTransmissao As System.Windows.Forms.GroupBox
    Friend WithEvents rtxtErroResponse As System.Windows.Forms.RichTextBox
    Friend WithEvents lbPeriodoIntervalo As System.Windows.Forms.Label
    Friend WithEvents txtPeriodoFinal As System.Windows.Forms.TextBox
    Friend WithEvents lblFilial As System.Windows.Forms.Label
    Friend WithEvents pnlErros As System.Windows.Forms.Panel
    Friend WithEvents X_TRANSMITIR As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CodigoLancamento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemLancamento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoMaterial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescricaoMaterial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataOperacao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TipoOperacao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Operacao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NotaFiscal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoEmpresa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoFilial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QuantidadeMovimentada As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoAgrotoxico As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents responseError As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusTransmissao As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
