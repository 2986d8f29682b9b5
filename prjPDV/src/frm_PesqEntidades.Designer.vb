<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqEntidades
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PesqEntidades))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_MultiSelecao = New System.Windows.Forms.ToolStripButton()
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
        Me.txt_Texto = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_Metodo = New System.Windows.Forms.ComboBox()
        Me.cmb_Campos = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.sta_Info = New System.Windows.Forms.StatusStrip()
        Me.st_Pesquisa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FANTASIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENDERECO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CPFCNPJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_IE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DDD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_TELEFONE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_FATURAMENTO_BLOQUEADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_ATIVO_EXTENSO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CONVENIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_BAIRRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PR_COMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.sta_Info.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Nav_Bar)
        Me.Panel1.Controls.Add(Me.txt_Texto)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmb_Metodo)
        Me.Panel1.Controls.Add(Me.cmb_Campos)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1087, 96)
        Me.Panel1.TabIndex = 14
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_MultiSelecao, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(1087, 25)
        Me.Nav_Bar.TabIndex = 21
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
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.Text = "ToolStripButton2"
        '
        'btn_MultiSelecao
        '
        Me.btn_MultiSelecao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_MultiSelecao.Image = CType(resources.GetObject("btn_MultiSelecao.Image"), System.Drawing.Image)
        Me.btn_MultiSelecao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_MultiSelecao.Name = "btn_MultiSelecao"
        Me.btn_MultiSelecao.Size = New System.Drawing.Size(23, 22)
        Me.btn_MultiSelecao.Text = "ToolStripButton3"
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
        'txt_Texto
        '
        Me.txt_Texto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Texto.Location = New System.Drawing.Point(249, 69)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(478, 21)
        Me.txt_Texto.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(246, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Texto"
        '
        'cmb_Metodo
        '
        Me.cmb_Metodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Metodo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Metodo.FormattingEnabled = True
        Me.cmb_Metodo.Items.AddRange(New Object() {"INICIANDO EM", "CONTENDO"})
        Me.cmb_Metodo.Location = New System.Drawing.Point(61, 69)
        Me.cmb_Metodo.Name = "cmb_Metodo"
        Me.cmb_Metodo.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Metodo.TabIndex = 3
        '
        'cmb_Campos
        '
        Me.cmb_Campos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Campos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Campos.FormattingEnabled = True
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "ENTIDADE", "CNPJ / CPF", "NOME FANTASIA", "ENDEREÇO", "GRUPO"})
        Me.cmb_Campos.Location = New System.Drawing.Point(61, 45)
        Me.cmb_Campos.Name = "cmb_Campos"
        Me.cmb_Campos.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Campos.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Método"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Campo"
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 344)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1087, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 322)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(1087, 22)
        Me.sta_Info.TabIndex = 20
        Me.sta_Info.Text = "StatusStrip1"
        '
        'st_Pesquisa
        '
        Me.st_Pesquisa.AutoSize = False
        Me.st_Pesquisa.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Pesquisa.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.st_Pesquisa.Name = "st_Pesquisa"
        Me.st_Pesquisa.Size = New System.Drawing.Size(400, 17)
        Me.st_Pesquisa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_Pesquisa.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.DS_FANTASIA, Me.DS_ENDERECO, Me.DS_CIDADE, Me.DS_UF, Me.NR_CPFCNPJ, Me.DS_GRUPO, Me.NR_IE, Me.NR_DDD, Me.NR_TELEFONE, Me.X_FATURAMENTO_BLOQUEADO, Me.DS_OBS, Me.X_ATIVO_EXTENSO, Me.CD_CONVENIO, Me.DS_BAIRRO, Me.PR_COMISSAO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Pesquisa.RowTemplate.Height = 16
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1087, 226)
        Me.dgv_Pesquisa.TabIndex = 21
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_ENTIDADE.FillWeight = 10.15228!
        Me.CD_ENTIDADE.HeaderText = "Cód."
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.Width = 75
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        Me.DS_ENTIDADE.FillWeight = 189.8477!
        Me.DS_ENTIDADE.HeaderText = "Entidade"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        '
        'DS_FANTASIA
        '
        Me.DS_FANTASIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_FANTASIA.DataPropertyName = "DS_FANTASIA"
        Me.DS_FANTASIA.HeaderText = "Fantasia"
        Me.DS_FANTASIA.Name = "DS_FANTASIA"
        '
        'DS_ENDERECO
        '
        Me.DS_ENDERECO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ENDERECO.DataPropertyName = "DS_ENDERECO"
        Me.DS_ENDERECO.HeaderText = "Endereço"
        Me.DS_ENDERECO.Name = "DS_ENDERECO"
        Me.DS_ENDERECO.Width = 150
        '
        'DS_CIDADE
        '
        Me.DS_CIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CIDADE.DataPropertyName = "DS_CIDADE"
        Me.DS_CIDADE.HeaderText = "Cidade"
        Me.DS_CIDADE.Name = "DS_CIDADE"
        '
        'DS_UF
        '
        Me.DS_UF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UF.DataPropertyName = "DS_UF"
        Me.DS_UF.HeaderText = "UF"
        Me.DS_UF.Name = "DS_UF"
        Me.DS_UF.Width = 30
        '
        'NR_CPFCNPJ
        '
        Me.NR_CPFCNPJ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NR_CPFCNPJ.DataPropertyName = "NR_CPFCNPJ"
        Me.NR_CPFCNPJ.HeaderText = "CNPJ/CPF"
        Me.NR_CPFCNPJ.Name = "NR_CPFCNPJ"
        '
        'DS_GRUPO
        '
        Me.DS_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_GRUPO.DataPropertyName = "DS_GRUPO"
        Me.DS_GRUPO.HeaderText = "Grupo"
        Me.DS_GRUPO.Name = "DS_GRUPO"
        Me.DS_GRUPO.Width = 125
        '
        'NR_IE
        '
        Me.NR_IE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_IE.DataPropertyName = "NR_IE"
        Me.NR_IE.HeaderText = "IE"
        Me.NR_IE.Name = "NR_IE"
        Me.NR_IE.Visible = False
        '
        'NR_DDD
        '
        Me.NR_DDD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NR_DDD.DataPropertyName = "NR_DDD"
        Me.NR_DDD.HeaderText = "DDD"
        Me.NR_DDD.Name = "NR_DDD"
        '
        'NR_TELEFONE
        '
        Me.NR_TELEFONE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NR_TELEFONE.DataPropertyName = "NR_TELEFONE"
        Me.NR_TELEFONE.HeaderText = "Telefone"
        Me.NR_TELEFONE.MinimumWidth = 50
        Me.NR_TELEFONE.Name = "NR_TELEFONE"
        '
        'X_FATURAMENTO_BLOQUEADO
        '
        Me.X_FATURAMENTO_BLOQUEADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_FATURAMENTO_BLOQUEADO.DataPropertyName = "X_FATURAMENTO_BLOQUEADO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.X_FATURAMENTO_BLOQUEADO.DefaultCellStyle = DataGridViewCellStyle4
        Me.X_FATURAMENTO_BLOQUEADO.HeaderText = "Bloqueado"
        Me.X_FATURAMENTO_BLOQUEADO.Name = "X_FATURAMENTO_BLOQUEADO"
        Me.X_FATURAMENTO_BLOQUEADO.Width = 70
        '
        'DS_OBS
        '
        Me.DS_OBS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBS.DataPropertyName = "DS_OBS"
        Me.DS_OBS.HeaderText = "DS_OBS"
        Me.DS_OBS.Name = "DS_OBS"
        Me.DS_OBS.Visible = False
        '
        'X_ATIVO_EXTENSO
        '
        Me.X_ATIVO_EXTENSO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_ATIVO_EXTENSO.DataPropertyName = "X_ATIVO_EXTENSO"
        Me.X_ATIVO_EXTENSO.HeaderText = "Ativo"
        Me.X_ATIVO_EXTENSO.Name = "X_ATIVO_EXTENSO"
        Me.X_ATIVO_EXTENSO.ReadOnly = True
        Me.X_ATIVO_EXTENSO.Width = 110
        '
        'CD_CONVENIO
        '
        Me.CD_CONVENIO.DataPropertyName = "CD_CONVENIO"
        Me.CD_CONVENIO.HeaderText = "CD_CONVENIO"
        Me.CD_CONVENIO.Name = "CD_CONVENIO"
        Me.CD_CONVENIO.Visible = False
        '
        'DS_BAIRRO
        '
        Me.DS_BAIRRO.DataPropertyName = "DS_BAIRRO"
        Me.DS_BAIRRO.HeaderText = "DS_BAIRRO"
        Me.DS_BAIRRO.Name = "DS_BAIRRO"
        Me.DS_BAIRRO.Visible = False
        '
        'PR_COMISSAO
        '
        Me.PR_COMISSAO.DataPropertyName = "PR_COMISSAO"
        Me.PR_COMISSAO.HeaderText = "PR_COMISSAO"
        Me.PR_COMISSAO.Name = "PR_COMISSAO"
        Me.PR_COMISSAO.Visible = False
        '
        'frm_PesqEntidades
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1087, 344)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frm_PesqEntidades"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa Entidades"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.sta_Info.ResumeLayout(False)
        Me.sta_Info.PerformLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents txt_Texto As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmb_Metodo As ComboBox
    Friend WithEvents cmb_Campos As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Nav_Bar As BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As ToolStripLabel
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Pesquisar As ToolStripButton
    Friend WithEvents btn_MultiSelecao As ToolStripButton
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
    Friend WithEvents sta_Info As StatusStrip
    Friend WithEvents st_Pesquisa As ToolStripStatusLabel
    Friend WithEvents dgv_Pesquisa As DataGridView
    Friend WithEvents CD_ENTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_FANTASIA As DataGridViewTextBoxColumn
    Friend WithEvents DS_ENDERECO As DataGridViewTextBoxColumn
    Friend WithEvents DS_CIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_UF As DataGridViewTextBoxColumn
    Friend WithEvents NR_CPFCNPJ As DataGridViewTextBoxColumn
    Friend WithEvents DS_GRUPO As DataGridViewTextBoxColumn
    Friend WithEvents NR_IE As DataGridViewTextBoxColumn
    Friend WithEvents NR_DDD As DataGridViewTextBoxColumn
    Friend WithEvents NR_TELEFONE As DataGridViewTextBoxColumn
    Friend WithEvents X_FATURAMENTO_BLOQUEADO As DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS As DataGridViewTextBoxColumn
    Friend WithEvents X_ATIVO_EXTENSO As DataGridViewTextBoxColumn
    Friend WithEvents CD_CONVENIO As DataGridViewTextBoxColumn
    Friend WithEvents DS_BAIRRO As DataGridViewTextBoxColumn
    Friend WithEvents PR_COMISSAO As DataGridViewTextBoxColumn
End Class
