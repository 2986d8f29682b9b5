<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Pendencias_Financeiras
    Inherits System.Windows.Forms.Form

    'Form substitui o descarte para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    'Não o modifique usando o editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Pendencias_Financeiras))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.pnl_Cabecalho = New System.Windows.Forms.Panel()
        Me.Nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.mnu_Produtos = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Produtos_Natureza_Multipla = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Produtos_Unidades_Conversao_Multipla = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmd_Fechar = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_Pendencias = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias = New System.Windows.Forms.DataGridView()
        Me.NR_DOCUMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PARCELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_VENCIMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VALOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Origem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Pendencias_Grupo = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias_Grupo = New System.Windows.Forms.DataGridView()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DOCUMENTO_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PARCELA_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_VENCIMENTO_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VALOR_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Origem_Grupo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnl_Principal.SuspendLayout()
        Me.pnl_Cabecalho.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.mnu_Produtos.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_Pendencias.SuspendLayout()
        CType(Me.dgv_Pendencias, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Pendencias_Grupo.SuspendLayout()
        CType(Me.dgv_Pendencias_Grupo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.cmd_Fechar)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 596)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(708, 35)
        Me.pnl_Principal.TabIndex = 4
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal.Enabled = False
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ed_VlTotal.Location = New System.Drawing.Point(563, 4)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(133, 27)
        Me.ed_VlTotal.TabIndex = 136
        Me.ed_VlTotal.Text = "0,00"
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label25.Location = New System.Drawing.Point(495, 8)
        Me.Label25.Margin = New System.Windows.Forms.Padding(0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(63, 19)
        Me.Label25.TabIndex = 135
        Me.Label25.Text = "TOTAL"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.AutoSize = True
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 631)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(708, 0)
        Me.pnl_Rodape.TabIndex = 17
        '
        'pnl_Cabecalho
        '
        Me.pnl_Cabecalho.AutoSize = True
        Me.pnl_Cabecalho.Controls.Add(Me.Nav_Bar)
        Me.pnl_Cabecalho.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cabecalho.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Cabecalho.Name = "pnl_Cabecalho"
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(708, 25)
        Me.pnl_Cabecalho.TabIndex = 107
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(708, 25)
        Me.Nav_Bar.TabIndex = 113
        Me.Nav_Bar.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(35, 22)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total de Registros Encontrados"
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.Text = "ToolStripButton1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 21)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BindingNavigatorPositionItem.ToolTipText = "Posição Atual"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        Me.btn_Sair.Text = "ToolStripButton4"
        '
        'mnu_Produtos
        '
        Me.mnu_Produtos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Produtos_Natureza_Multipla, Me.mnu_Produtos_Unidades_Conversao_Multipla})
        Me.mnu_Produtos.Name = "mnu_Produtos"
        Me.mnu_Produtos.Size = New System.Drawing.Size(397, 48)
        '
        'mnu_Produtos_Natureza_Multipla
        '
        Me.mnu_Produtos_Natureza_Multipla.Name = "mnu_Produtos_Natureza_Multipla"
        Me.mnu_Produtos_Natureza_Multipla.Size = New System.Drawing.Size(396, 22)
        Me.mnu_Produtos_Natureza_Multipla.Text = "Informar Natureza para Produtos Selecionados"
        '
        'mnu_Produtos_Unidades_Conversao_Multipla
        '
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Name = "mnu_Produtos_Unidades_Conversao_Multipla"
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Size = New System.Drawing.Size(396, 22)
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Text = "Informar Unidades de Conversão para Produtos Selecionados"
        '
        'cmd_Fechar
        '
        Me.cmd_Fechar.Location = New System.Drawing.Point(563, 6)
        Me.cmd_Fechar.Name = "cmd_Fechar"
        Me.cmd_Fechar.Size = New System.Drawing.Size(133, 23)
        Me.cmd_Fechar.TabIndex = 137
        Me.cmd_Fechar.Text = "&Fechar"
        Me.cmd_Fechar.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ed_VlTotal)
        Me.Panel1.Controls.Add(Me.Label25)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 561)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(708, 35)
        Me.Panel1.TabIndex = 111
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_Pendencias)
        Me.tab_Principal.Controls.Add(Me.tab_Pendencias_Grupo)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Principal.Location = New System.Drawing.Point(0, 25)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(708, 536)
        Me.tab_Principal.TabIndex = 112
        '
        'tab_Pendencias
        '
        Me.tab_Pendencias.Controls.Add(Me.dgv_Pendencias)
        Me.tab_Pendencias.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendencias.Name = "tab_Pendencias"
        Me.tab_Pendencias.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendencias.Size = New System.Drawing.Size(700, 510)
        Me.tab_Pendencias.TabIndex = 0
        Me.tab_Pendencias.Text = "PENDÊNCIAS DA ENTIDADE"
        Me.tab_Pendencias.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias
        '
        Me.dgv_Pendencias.AllowUserToAddRows = False
        Me.dgv_Pendencias.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgv_Pendencias.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Pendencias.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NR_DOCUMENTO, Me.NR_PARCELA, Me.DT_VENCIMENTO, Me.VL_VALOR, Me.Origem})
        Me.dgv_Pendencias.ContextMenuStrip = Me.mnu_Produtos
        Me.dgv_Pendencias.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias.Name = "dgv_Pendencias"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Pendencias.RowTemplate.Height = 16
        Me.dgv_Pendencias.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias.Size = New System.Drawing.Size(694, 504)
        Me.dgv_Pendencias.TabIndex = 109
        '
        'NR_DOCUMENTO
        '
        Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO.DataPropertyName = "Documento"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_DOCUMENTO.DefaultCellStyle = DataGridViewCellStyle3
        Me.NR_DOCUMENTO.FillWeight = 10.15228!
        Me.NR_DOCUMENTO.HeaderText = "Documento"
        Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.ReadOnly = True
        Me.NR_DOCUMENTO.Width = 80
        '
        'NR_PARCELA
        '
        Me.NR_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELA.DataPropertyName = "Parcela"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELA.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_PARCELA.FillWeight = 194.8157!
        Me.NR_PARCELA.HeaderText = "Pr."
        Me.NR_PARCELA.Name = "NR_PARCELA"
        Me.NR_PARCELA.ReadOnly = True
        Me.NR_PARCELA.Width = 42
        '
        'DT_VENCIMENTO
        '
        Me.DT_VENCIMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_VENCIMENTO.DataPropertyName = "Vencimento"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_VENCIMENTO.DefaultCellStyle = DataGridViewCellStyle5
        Me.DT_VENCIMENTO.HeaderText = "Vencimento"
        Me.DT_VENCIMENTO.Name = "DT_VENCIMENTO"
        Me.DT_VENCIMENTO.ReadOnly = True
        Me.DT_VENCIMENTO.Width = 80
        '
        'VL_VALOR
        '
        Me.VL_VALOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VALOR.DataPropertyName = "Valor"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = "0"
        Me.VL_VALOR.DefaultCellStyle = DataGridViewCellStyle6
        Me.VL_VALOR.HeaderText = "Valor"
        Me.VL_VALOR.Name = "VL_VALOR"
        Me.VL_VALOR.ReadOnly = True
        Me.VL_VALOR.Width = 115
        '
        'Origem
        '
        Me.Origem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Origem.DataPropertyName = "Origem"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Origem.DefaultCellStyle = DataGridViewCellStyle7
        Me.Origem.HeaderText = "Origem"
        Me.Origem.Name = "Origem"
        Me.Origem.Width = 50
        '
        'tab_Pendencias_Grupo
        '
        Me.tab_Pendencias_Grupo.Controls.Add(Me.dgv_Pendencias_Grupo)
        Me.tab_Pendencias_Grupo.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendencias_Grupo.Name = "tab_Pendencias_Grupo"
        Me.tab_Pendencias_Grupo.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendencias_Grupo.Size = New System.Drawing.Size(700, 510)
        Me.tab_Pendencias_Grupo.TabIndex = 1
        Me.tab_Pendencias_Grupo.Text = "PENDÊNCIAS DO GRUPO DA ENTIDADE"
        Me.tab_Pendencias_Grupo.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias_Grupo
        '
        Me.dgv_Pendencias_Grupo.AllowUserToAddRows = False
        Me.dgv_Pendencias_Grupo.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgv_Pendencias_Grupo.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgv_Pendencias_Grupo.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias_Grupo.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias_Grupo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_ENTIDADE, Me.NR_DOCUMENTO_GRUPO, Me.NR_PARCELA_GRUPO, Me.DT_VENCIMENTO_GRUPO, Me.VL_VALOR_GRUPO, Me.Origem_Grupo})
        Me.dgv_Pendencias_Grupo.ContextMenuStrip = Me.mnu_Produtos
        Me.dgv_Pendencias_Grupo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias_Grupo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias_Grupo.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias_Grupo.Name = "dgv_Pendencias_Grupo"
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias_Grupo.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.dgv_Pendencias_Grupo.RowTemplate.Height = 16
        Me.dgv_Pendencias_Grupo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias_Grupo.Size = New System.Drawing.Size(694, 504)
        Me.dgv_Pendencias_Grupo.TabIndex = 110
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "Entidade"
        Me.DS_ENTIDADE.HeaderText = "Cliente"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        '
        'NR_DOCUMENTO_GRUPO
        '
        Me.NR_DOCUMENTO_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO_GRUPO.DataPropertyName = "Documento"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_DOCUMENTO_GRUPO.DefaultCellStyle = DataGridViewCellStyle10
        Me.NR_DOCUMENTO_GRUPO.FillWeight = 10.15228!
        Me.NR_DOCUMENTO_GRUPO.HeaderText = "Documento"
        Me.NR_DOCUMENTO_GRUPO.Name = "NR_DOCUMENTO_GRUPO"
        Me.NR_DOCUMENTO_GRUPO.ReadOnly = True
        Me.NR_DOCUMENTO_GRUPO.Width = 80
        '
        'NR_PARCELA_GRUPO
        '
        Me.NR_PARCELA_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELA_GRUPO.DataPropertyName = "Parcela"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELA_GRUPO.DefaultCellStyle = DataGridViewCellStyle11
        Me.NR_PARCELA_GRUPO.FillWeight = 194.8157!
        Me.NR_PARCELA_GRUPO.HeaderText = "Pr."
        Me.NR_PARCELA_GRUPO.Name = "NR_PARCELA_GRUPO"
        Me.NR_PARCELA_GRUPO.ReadOnly = True
        Me.NR_PARCELA_GRUPO.Width = 42
        '
        'DT_VENCIMENTO_GRUPO
        '
        Me.DT_VENCIMENTO_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_VENCIMENTO_GRUPO.DataPropertyName = "Vencimento"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_VENCIMENTO_GRUPO.DefaultCellStyle = DataGridViewCellStyle12
        Me.DT_VENCIMENTO_GRUPO.HeaderText = "Vencimento"
        Me.DT_VENCIMENTO_GRUPO.Name = "DT_VENCIMENTO_GRUPO"
        Me.DT_VENCIMENTO_GRUPO.ReadOnly = True
        Me.DT_VENCIMENTO_GRUPO.Width = 80
        '
        'VL_VALOR_GRUPO
        '
        Me.VL_VALOR_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VALOR_GRUPO.DataPropertyName = "Valor"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = "0"
        Me.VL_VALOR_GRUPO.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_VALOR_GRUPO.HeaderText = "Valor"
        Me.VL_VALOR_GRUPO.Name = "VL_VALOR_GRUPO"
        Me.VL_VALOR_GRUPO.ReadOnly = True
        Me.VL_VALOR_GRUPO.Width = 115
        '
        'Origem_Grupo
        '
        Me.Origem_Grupo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Origem_Grupo.DataPropertyName = "Origem"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Origem_Grupo.DefaultCellStyle = DataGridViewCellStyle14
        Me.Origem_Grupo.HeaderText = "Origem"
        Me.Origem_Grupo.Name = "Origem_Grupo"
        Me.Origem_Grupo.Width = 50
        '
        'frm_Pendencias_Financeiras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 631)
        Me.Controls.Add(Me.tab_Principal)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Pendencias_Financeiras"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pendências Financeiras"
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Cabecalho.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.mnu_Produtos.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_Pendencias.ResumeLayout(False)
        CType(Me.dgv_Pendencias, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Pendencias_Grupo.ResumeLayout(False)
        CType(Me.dgv_Pendencias_Grupo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnl_Rodape As Panel
    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents mnu_Produtos As ContextMenuStrip
    Friend WithEvents pnl_Cabecalho As Panel
    Friend WithEvents mnu_Produtos_Natureza_Multipla As ToolStripMenuItem
    Friend WithEvents Nav_Bar As BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As ToolStripLabel
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveFirstItem As ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    Friend WithEvents mnu_Produtos_Unidades_Conversao_Multipla As ToolStripMenuItem
    Friend WithEvents ed_VlTotal As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents cmd_Fechar As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents tab_Principal As TabControl
    Friend WithEvents tab_Pendencias As TabPage
    Friend WithEvents dgv_Pendencias As DataGridView
    Friend WithEvents NR_DOCUMENTO As DataGridViewTextBoxColumn
    Friend WithEvents NR_PARCELA As DataGridViewTextBoxColumn
    Friend WithEvents DT_VENCIMENTO As DataGridViewTextBoxColumn
    Friend WithEvents VL_VALOR As DataGridViewTextBoxColumn
    Friend WithEvents Origem As DataGridViewTextBoxColumn
    Friend WithEvents tab_Pendencias_Grupo As TabPage
    Friend WithEvents dgv_Pendencias_Grupo As DataGridView
    Friend WithEvents DS_ENTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents NR_DOCUMENTO_GRUPO As DataGridViewTextBoxColumn
    Friend WithEvents NR_PARCELA_GRUPO As DataGridViewTextBoxColumn
    Friend WithEvents DT_VENCIMENTO_GRUPO As DataGridViewTextBoxColumn
    Friend WithEvents VL_VALOR_GRUPO As DataGridViewTextBoxColumn
    Friend WithEvents Origem_Grupo As DataGridViewTextBoxColumn
End Class
