<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogReducaoZ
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogReducaoZ))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tsBarraMenu = New System.Windows.Forms.ToolStrip()
        Me.btnPesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btnFechar = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtDtReducaoZInicial = New System.Windows.Forms.TextBox()
        Me.txtDtReducaoZFinal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtNrReducaoZ = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvLogReducaoZ = New System.Windows.Forms.DataGridView()
        Me.Codigo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataReducaoZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IMPRESSORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Transmitir = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.DescricaoErroTransmissao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumeroDocumentoInicial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataMovimento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Transmitida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoStatusTransmissao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoUsuario = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CodigoUsuarioAtualizou = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataCadastro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataAtualizacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumeroContadorReinicio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tsBarraMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvLogReducaoZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsBarraMenu
        '
        Me.tsBarraMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPesquisar, Me.btnFechar})
        Me.tsBarraMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsBarraMenu.Name = "tsBarraMenu"
        Me.tsBarraMenu.Size = New System.Drawing.Size(800, 25)
        Me.tsBarraMenu.TabIndex = 0
        Me.tsBarraMenu.Text = "ToolStrip1"
        '
        'btnPesquisar
        '
        Me.btnPesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPesquisar.Image = CType(resources.GetObject("btnPesquisar.Image"), System.Drawing.Image)
        Me.btnPesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPesquisar.Name = "btnPesquisar"
        Me.btnPesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btnPesquisar.Text = "Localizar"
        '
        'btnFechar
        '
        Me.btnFechar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFechar.Image = CType(resources.GetObject("btnFechar.Image"), System.Drawing.Image)
        Me.btnFechar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFechar.Name = "btnFechar"
        Me.btnFechar.Size = New System.Drawing.Size(23, 22)
        Me.btnFechar.Text = "Fechar"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtDtReducaoZInicial)
        Me.Panel1.Controls.Add(Me.txtDtReducaoZFinal)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cmbStatus)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.txtNrReducaoZ)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 84)
        Me.Panel1.TabIndex = 9
        '
        'txtDtReducaoZInicial
        '
        Me.txtDtReducaoZInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtReducaoZInicial.Location = New System.Drawing.Point(143, 8)
        Me.txtDtReducaoZInicial.Name = "txtDtReducaoZInicial"
        Me.txtDtReducaoZInicial.Size = New System.Drawing.Size(85, 21)
        Me.txtDtReducaoZInicial.TabIndex = 81
        Me.txtDtReducaoZInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDtReducaoZFinal
        '
        Me.txtDtReducaoZFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtReducaoZFinal.Location = New System.Drawing.Point(282, 8)
        Me.txtDtReducaoZFinal.Name = "txtDtReducaoZFinal"
        Me.txtDtReducaoZFinal.Size = New System.Drawing.Size(85, 21)
        Me.txtDtReducaoZFinal.TabIndex = 82
        Me.txtDtReducaoZFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(249, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 301
        Me.Label1.Text = "à"
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Items.AddRange(New Object() {"", "Sucesso", "Pendentes", "Erros", "Todas"})
        Me.cmbStatus.Location = New System.Drawing.Point(143, 33)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(84, 21)
        Me.cmbStatus.TabIndex = 83
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(52, 61)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(72, 13)
        Me.Label43.TabIndex = 296
        Me.Label43.Text = "Nr Reducao Z"
        '
        'txtNrReducaoZ
        '
        Me.txtNrReducaoZ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNrReducaoZ.Location = New System.Drawing.Point(142, 58)
        Me.txtNrReducaoZ.Name = "txtNrReducaoZ"
        Me.txtNrReducaoZ.Size = New System.Drawing.Size(85, 21)
        Me.txtNrReducaoZ.TabIndex = 84
        Me.txtNrReducaoZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(11, 12)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(113, 13)
        Me.Label12.TabIndex = 85
        Me.Label12.Text = "Data Redução Z de"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(81, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Status"
        '
        'dgvLogReducaoZ
        '
        Me.dgvLogReducaoZ.AllowUserToAddRows = False
        Me.dgvLogReducaoZ.AllowUserToDeleteRows = False
        Me.dgvLogReducaoZ.AllowUserToOrderColumns = True
        Me.dgvLogReducaoZ.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgvLogReducaoZ.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.dgvLogReducaoZ.BackgroundColor = System.Drawing.Color.White
        Me.dgvLogReducaoZ.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvLogReducaoZ.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Codigo, Me.DataReducaoZ, Me.CD_IMPRESSORA, Me.Status, Me.Transmitir, Me.DescricaoErroTransmissao, Me.NumeroDocumentoInicial, Me.DataMovimento, Me.Transmitida, Me.CodigoStatusTransmissao, Me.CodigoUsuario, Me.CodigoUsuarioAtualizou, Me.DataCadastro, Me.DataAtualizacao, Me.NumeroContadorReinicio})
        Me.dgvLogReducaoZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLogReducaoZ.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvLogReducaoZ.Location = New System.Drawing.Point(0, 109)
        Me.dgvLogReducaoZ.MultiSelect = False
        Me.dgvLogReducaoZ.Name = "dgvLogReducaoZ"
        Me.dgvLogReducaoZ.ReadOnly = True
        Me.dgvLogReducaoZ.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvLogReducaoZ.RowHeadersVisible = False
        Me.dgvLogReducaoZ.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvLogReducaoZ.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvLogReducaoZ.RowTemplate.Height = 16
        Me.dgvLogReducaoZ.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvLogReducaoZ.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvLogReducaoZ.Size = New System.Drawing.Size(800, 341)
        Me.dgvLogReducaoZ.TabIndex = 229
        Me.dgvLogReducaoZ.Tag = ""
        '
        'Codigo
        '
        Me.Codigo.DataPropertyName = "Codigo"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Codigo.DefaultCellStyle = DataGridViewCellStyle2
        Me.Codigo.HeaderText = "Cód. Lançamento"
        Me.Codigo.Name = "Codigo"
        Me.Codigo.ReadOnly = True
        Me.Codigo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Codigo.Width = 97
        '
        'DataReducaoZ
        '
        Me.DataReducaoZ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataReducaoZ.DataPropertyName = "DataReducaoZ"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataReducaoZ.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataReducaoZ.FillWeight = 47.70442!
        Me.DataReducaoZ.HeaderText = "Data Redução"
        Me.DataReducaoZ.Name = "DataReducaoZ"
        Me.DataReducaoZ.ReadOnly = True
        Me.DataReducaoZ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataReducaoZ.Width = 150
        '
        'CD_IMPRESSORA
        '
        Me.CD_IMPRESSORA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IMPRESSORA.DataPropertyName = "CodigoImpressora"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_IMPRESSORA.DefaultCellStyle = DataGridViewCellStyle4
        Me.CD_IMPRESSORA.HeaderText = "Cód. Impressora"
        Me.CD_IMPRESSORA.Name = "CD_IMPRESSORA"
        Me.CD_IMPRESSORA.ReadOnly = True
        Me.CD_IMPRESSORA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Status
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Status.DefaultCellStyle = DataGridViewCellStyle5
        Me.Status.HeaderText = "Status"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 62
        '
        'Transmitir
        '
        Me.Transmitir.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Transmitir.FillWeight = 120.0!
        Me.Transmitir.HeaderText = ""
        Me.Transmitir.Name = "Transmitir"
        Me.Transmitir.ReadOnly = True
        Me.Transmitir.Text = "Transmitir"
        Me.Transmitir.UseColumnTextForButtonValue = True
        '
        'DescricaoErroTransmissao
        '
        Me.DescricaoErroTransmissao.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DescricaoErroTransmissao.DataPropertyName = "DescricaoErroTransmissao"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.DescricaoErroTransmissao.DefaultCellStyle = DataGridViewCellStyle6
        Me.DescricaoErroTransmissao.FillWeight = 360.0!
        Me.DescricaoErroTransmissao.HeaderText = "Log"
        Me.DescricaoErroTransmissao.Name = "DescricaoErroTransmissao"
        Me.DescricaoErroTransmissao.ReadOnly = True
        Me.DescricaoErroTransmissao.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NumeroDocumentoInicial
        '
        Me.NumeroDocumentoInicial.DataPropertyName = "NumeroDocumentoInicial"
        Me.NumeroDocumentoInicial.HeaderText = "Núm. Documento Inicial"
        Me.NumeroDocumentoInicial.Name = "NumeroDocumentoInicial"
        Me.NumeroDocumentoInicial.ReadOnly = True
        Me.NumeroDocumentoInicial.Visible = False
        Me.NumeroDocumentoInicial.Width = 145
        '
        'DataMovimento
        '
        Me.DataMovimento.DataPropertyName = "DataMovimento"
        Me.DataMovimento.HeaderText = "Data de Movimento"
        Me.DataMovimento.Name = "DataMovimento"
        Me.DataMovimento.ReadOnly = True
        Me.DataMovimento.Visible = False
        Me.DataMovimento.Width = 125
        '
        'Transmitida
        '
        Me.Transmitida.DataPropertyName = "Transmitida"
        Me.Transmitida.HeaderText = "Transmitida"
        Me.Transmitida.Name = "Transmitida"
        Me.Transmitida.ReadOnly = True
        Me.Transmitida.Visible = False
        Me.Transmitida.Width = 86
        '
        'CodigoStatusTransmissao
        '
        Me.CodigoStatusTransmissao.DataPropertyName = "CodigoStatusTransmissao"
        Me.CodigoStatusTransmissao.HeaderText = "Cód Status Transmissao"
        Me.CodigoStatusTransmissao.Name = "CodigoStatusTransmissao"
        Me.CodigoStatusTransmissao.ReadOnly = True
        Me.CodigoStatusTransmissao.Visible = False
        Me.CodigoStatusTransmissao.Width = 146
        '
        'CodigoUsuario
        '
        Me.CodigoUsuario.DataPropertyName = "CodigoUsuarioCadastrou"
        Me.CodigoUsuario.HeaderText = "Cód. Usuário"
        Me.CodigoUsuario.Name = "CodigoUsuario"
        Me.CodigoUsuario.ReadOnly = True
        Me.CodigoUsuario.Visible = False
        Me.CodigoUsuario.Width = 93
        '
        'CodigoUsuarioAtualizou
        '
        Me.CodigoUsuarioAtualizou.DataPropertyName = "CodigoUsuarioAtualizou"
        Me.CodigoUsuarioAtualizou.HeaderText = "Cód Usuário At."
        Me.CodigoUsuarioAtualizou.Name = "CodigoUsuarioAtualizou"
        Me.CodigoUsuarioAtualizou.ReadOnly = True
        Me.CodigoUsuarioAtualizou.Visible = False
        Me.CodigoUsuarioAtualizou.Width = 106
        '
        'DataCadastro
        '
        Me.DataCadastro.DataPropertyName = "DataCadastro"
        Me.DataCadastro.HeaderText = "Data Cadastro"
        Me.DataCadastro.Name = "DataCadastro"
        Me.DataCadastro.ReadOnly = True
        Me.DataCadastro.Visible = False
        '
        'DataAtualizacao
        '
        Me.DataAtualizacao.DataPropertyName = "DataAtualizacao"
        Me.DataAtualizacao.HeaderText = "Data Atualização"
        Me.DataAtualizacao.Name = "DataAtualizacao"
        Me.DataAtualizacao.ReadOnly = True
        Me.DataAtualizacao.Visible = False
        Me.DataAtualizacao.Width = 113
        '
        'NumeroContadorReinicio
        '
        Me.NumeroContadorReinicio.DataPropertyName = "NumeroContadorReinicio"
        Me.NumeroContadorReinicio.HeaderText = "Nro. Contadir Reinicio"
        Me.NumeroContadorReinicio.Name = "NumeroContadorReinicio"
        Me.NumeroContadorReinicio.ReadOnly = True
        Me.NumeroContadorReinicio.Visible = False
        Me.NumeroContadorReinicio.Width = 135
        '
        'frmLogReducaoZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.dgvLogReducaoZ)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tsBarraMenu)
        Me.Name = "frmLogReducaoZ"
        Me.Text = "Log Redução Z"
        Me.tsBarraMenu.ResumeLayout(False)
        Me.tsBarraMenu.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvLogReducaoZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tsBarraMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents btnFechar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDtReducaoZInicial As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents txtNrReducaoZ As System.Windows.Forms.TextBox
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents btnPesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtDtReducaoZFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvLogReducaoZ As System.Windows.Forms.DataGridView
    Friend WithEvents Codigo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataReducaoZ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_IMPRESSORA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Transmitir As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents DescricaoErroTransmissao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumeroDocumentoInicial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataMovimento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Transmitida As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoStatusTransmissao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoUsuario As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodigoUsuarioAtualizou As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataCadastro As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataAtualizacao As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NumeroContadorReinicio As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
