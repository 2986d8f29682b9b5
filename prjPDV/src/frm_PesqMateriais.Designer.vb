<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqMateriais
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PesqMateriais))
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
        Me.CD_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_MINIMO_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CODBARRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ABREVIATURA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MARCA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_DISPONIVEL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_ATUALIZACAO_VL_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_IPI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_RED_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICADOR_PRODUCAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_SITTRIBUTARIA_ECF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICADOR_ARREDONDAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_ICMS_DENTRO_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CEST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_NCM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_COMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBSNF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CERTIFICADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CONTROLADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IM_FOTO = New System.Windows.Forms.DataGridViewImageColumn()
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA_DOIS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_GERENCIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_AGROTOXICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.Panel1.Size = New System.Drawing.Size(1249, 96)
        Me.Panel1.TabIndex = 0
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
        Me.Nav_Bar.Size = New System.Drawing.Size(1249, 25)
        Me.Nav_Bar.TabIndex = 30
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
        Me.txt_Texto.Location = New System.Drawing.Point(249, 68)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(478, 21)
        Me.txt_Texto.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(246, 52)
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
        Me.cmb_Metodo.Location = New System.Drawing.Point(61, 68)
        Me.cmb_Metodo.Name = "cmb_Metodo"
        Me.cmb_Metodo.Size = New System.Drawing.Size(179, 21)
        Me.cmb_Metodo.TabIndex = 1
        '
        'cmb_Campos
        '
        Me.cmb_Campos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Campos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Campos.FormattingEnabled = True
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "MATERIAL", "MATERIAL NF", "CÓDIGO DE BARRAS", "CÓDIGO DE IDENTIFICAÇÃO", "SUB-GRUPO", "MARCA", "CÓDIGO CEST", "DESCRIÇÃO NCM"})
        Me.cmb_Campos.Location = New System.Drawing.Point(61, 44)
        Me.cmb_Campos.Name = "cmb_Campos"
        Me.cmb_Campos.Size = New System.Drawing.Size(179, 21)
        Me.cmb_Campos.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Método"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Campo"
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 646)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1249, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 624)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(1249, 22)
        Me.sta_Info.TabIndex = 28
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
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_MATERIAL, Me.VL_MINIMO_VENDA, Me.CD_CODBARRA, Me.DS_MATERIAL, Me.DS_ABREVIATURA, Me.DS_MARCA, Me.NR_ESTOQUE_DISPONIVEL, Me.VL_VENDA, Me.DT_ATUALIZACAO_VL_VENDA, Me.AL_IPI, Me.NR_PERCENTUAL_RED_ICMS, Me.NR_INDICADOR_PRODUCAO, Me.NR_SITTRIBUTARIA_ECF, Me.NR_INDICADOR_ARREDONDAMENTO, Me.AL_ICMS_DENTRO_UF, Me.DS_MATERIAL_NF, Me.CD_CEST, Me.DS_NCM, Me.NR_PERCENTUAL_COMISSAO, Me.DS_OBSNF, Me.NR_CERTIFICADO, Me.X_CONTROLADO, Me.IM_FOTO, Me.NR_INDICE_CALCULO_QUANTIDADE_PESO, Me.VL_VENDA_DOIS, Me.VL_CUSTO_GERENCIAL, Me.X_AGROTOXICO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Pesquisa.RowTemplate.Height = 24
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1249, 528)
        Me.dgv_Pesquisa.TabIndex = 1
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_MATERIAL.FillWeight = 10.15228!
        Me.CD_MATERIAL.HeaderText = "Cód. Interno"
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        '
        'VL_MINIMO_VENDA
        '
        Me.VL_MINIMO_VENDA.DataPropertyName = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.HeaderText = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.Name = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.Visible = False
        '
        'CD_CODBARRA
        '
        Me.CD_CODBARRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CODBARRA.DataPropertyName = "CD_CODBARRA"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CODBARRA.DefaultCellStyle = DataGridViewCellStyle4
        Me.CD_CODBARRA.HeaderText = "Cód. EAN/GTIN"
        Me.CD_CODBARRA.Name = "CD_CODBARRA"
        Me.CD_CODBARRA.Width = 125
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL.FillWeight = 300.0!
        Me.DS_MATERIAL.HeaderText = "Material"
        Me.DS_MATERIAL.MinimumWidth = 150
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        '
        'DS_ABREVIATURA
        '
        Me.DS_ABREVIATURA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ABREVIATURA.DataPropertyName = "DS_ABREVIATURA"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "d"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.DS_ABREVIATURA.DefaultCellStyle = DataGridViewCellStyle5
        Me.DS_ABREVIATURA.HeaderText = "UND"
        Me.DS_ABREVIATURA.Name = "DS_ABREVIATURA"
        Me.DS_ABREVIATURA.Width = 35
        '
        'DS_MARCA
        '
        Me.DS_MARCA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_MARCA.DataPropertyName = "DS_MARCA"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Format = "d"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.DS_MARCA.DefaultCellStyle = DataGridViewCellStyle6
        Me.DS_MARCA.HeaderText = "Marca"
        Me.DS_MARCA.Name = "DS_MARCA"
        Me.DS_MARCA.Width = 150
        '
        'NR_ESTOQUE_DISPONIVEL
        '
        Me.NR_ESTOQUE_DISPONIVEL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_DISPONIVEL.DataPropertyName = "NR_ESTOQUE_DISPONIVEL"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N3"
        DataGridViewCellStyle7.NullValue = "0"
        Me.NR_ESTOQUE_DISPONIVEL.DefaultCellStyle = DataGridViewCellStyle7
        Me.NR_ESTOQUE_DISPONIVEL.HeaderText = "Estoque"
        Me.NR_ESTOQUE_DISPONIVEL.Name = "NR_ESTOQUE_DISPONIVEL"
        Me.NR_ESTOQUE_DISPONIVEL.Width = 80
        '
        'VL_VENDA
        '
        Me.VL_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA.DataPropertyName = "VL_VENDA"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = "0"
        Me.VL_VENDA.DefaultCellStyle = DataGridViewCellStyle8
        Me.VL_VENDA.HeaderText = "Valor"
        Me.VL_VENDA.MinimumWidth = 50
        Me.VL_VENDA.Name = "VL_VENDA"
        Me.VL_VENDA.Width = 95
        '
        'DT_ATUALIZACAO_VL_VENDA
        '
        Me.DT_ATUALIZACAO_VL_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_ATUALIZACAO_VL_VENDA.DataPropertyName = "DT_ATUALIZACAO_VL_VENDA"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.Format = "d"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.DT_ATUALIZACAO_VL_VENDA.DefaultCellStyle = DataGridViewCellStyle9
        Me.DT_ATUALIZACAO_VL_VENDA.HeaderText = "Últ. Alt. Vlr Venda"
        Me.DT_ATUALIZACAO_VL_VENDA.MinimumWidth = 50
        Me.DT_ATUALIZACAO_VL_VENDA.Name = "DT_ATUALIZACAO_VL_VENDA"
        Me.DT_ATUALIZACAO_VL_VENDA.Width = 135
        '
        'AL_IPI
        '
        Me.AL_IPI.DataPropertyName = "AL_IPI"
        Me.AL_IPI.HeaderText = "AL_IPI"
        Me.AL_IPI.Name = "AL_IPI"
        Me.AL_IPI.Visible = False
        '
        'NR_PERCENTUAL_RED_ICMS
        '
        Me.NR_PERCENTUAL_RED_ICMS.DataPropertyName = "NR_PERCENTUAL_RED_ICMS"
        Me.NR_PERCENTUAL_RED_ICMS.HeaderText = "NR_PERCENTUAL_RED_ICMS"
        Me.NR_PERCENTUAL_RED_ICMS.Name = "NR_PERCENTUAL_RED_ICMS"
        Me.NR_PERCENTUAL_RED_ICMS.Visible = False
        '
        'NR_INDICADOR_PRODUCAO
        '
        Me.NR_INDICADOR_PRODUCAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_INDICADOR_PRODUCAO.DataPropertyName = "NR_INDICADOR_PRODUCAO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_INDICADOR_PRODUCAO.DefaultCellStyle = DataGridViewCellStyle10
        Me.NR_INDICADOR_PRODUCAO.HeaderText = "IPPT"
        Me.NR_INDICADOR_PRODUCAO.MinimumWidth = 10
        Me.NR_INDICADOR_PRODUCAO.Name = "NR_INDICADOR_PRODUCAO"
        Me.NR_INDICADOR_PRODUCAO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NR_INDICADOR_PRODUCAO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NR_INDICADOR_PRODUCAO.Width = 40
        '
        'NR_SITTRIBUTARIA_ECF
        '
        Me.NR_SITTRIBUTARIA_ECF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_SITTRIBUTARIA_ECF.DataPropertyName = "NR_SITTRIBUTARIA_ECF"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_SITTRIBUTARIA_ECF.DefaultCellStyle = DataGridViewCellStyle11
        Me.NR_SITTRIBUTARIA_ECF.HeaderText = "CST"
        Me.NR_SITTRIBUTARIA_ECF.MinimumWidth = 10
        Me.NR_SITTRIBUTARIA_ECF.Name = "NR_SITTRIBUTARIA_ECF"
        Me.NR_SITTRIBUTARIA_ECF.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NR_SITTRIBUTARIA_ECF.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NR_SITTRIBUTARIA_ECF.Width = 35
        '
        'NR_INDICADOR_ARREDONDAMENTO
        '
        Me.NR_INDICADOR_ARREDONDAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_INDICADOR_ARREDONDAMENTO.DataPropertyName = "NR_INDICADOR_ARREDONDAMENTO"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_INDICADOR_ARREDONDAMENTO.DefaultCellStyle = DataGridViewCellStyle12
        Me.NR_INDICADOR_ARREDONDAMENTO.HeaderText = "IAT"
        Me.NR_INDICADOR_ARREDONDAMENTO.MinimumWidth = 10
        Me.NR_INDICADOR_ARREDONDAMENTO.Name = "NR_INDICADOR_ARREDONDAMENTO"
        Me.NR_INDICADOR_ARREDONDAMENTO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NR_INDICADOR_ARREDONDAMENTO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NR_INDICADOR_ARREDONDAMENTO.Width = 40
        '
        'AL_ICMS_DENTRO_UF
        '
        Me.AL_ICMS_DENTRO_UF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AL_ICMS_DENTRO_UF.DataPropertyName = "AL_ICMS_DENTRO_UF"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.AL_ICMS_DENTRO_UF.DefaultCellStyle = DataGridViewCellStyle13
        Me.AL_ICMS_DENTRO_UF.HeaderText = "% Icms"
        Me.AL_ICMS_DENTRO_UF.MinimumWidth = 50
        Me.AL_ICMS_DENTRO_UF.Name = "AL_ICMS_DENTRO_UF"
        Me.AL_ICMS_DENTRO_UF.Width = 75
        '
        'DS_MATERIAL_NF
        '
        Me.DS_MATERIAL_NF.DataPropertyName = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.HeaderText = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.Name = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.Visible = False
        '
        'CD_CEST
        '
        Me.CD_CEST.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CEST.DataPropertyName = "CD_CEST"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CEST.DefaultCellStyle = DataGridViewCellStyle14
        Me.CD_CEST.HeaderText = "Cód. CEST"
        Me.CD_CEST.MinimumWidth = 100
        Me.CD_CEST.Name = "CD_CEST"
        '
        'DS_NCM
        '
        Me.DS_NCM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_NCM.DataPropertyName = "DS_NCM"
        Me.DS_NCM.HeaderText = "Cód NCM/SH"
        Me.DS_NCM.MinimumWidth = 100
        Me.DS_NCM.Name = "DS_NCM"
        '
        'NR_PERCENTUAL_COMISSAO
        '
        Me.NR_PERCENTUAL_COMISSAO.DataPropertyName = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.HeaderText = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.Name = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.Visible = False
        '
        'DS_OBSNF
        '
        Me.DS_OBSNF.DataPropertyName = "DS_OBSNF"
        Me.DS_OBSNF.HeaderText = "DS_OBSNF"
        Me.DS_OBSNF.Name = "DS_OBSNF"
        Me.DS_OBSNF.Visible = False
        '
        'NR_CERTIFICADO
        '
        Me.NR_CERTIFICADO.DataPropertyName = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.HeaderText = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.Name = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.Visible = False
        '
        'X_CONTROLADO
        '
        Me.X_CONTROLADO.DataPropertyName = "X_CONTROLADO"
        Me.X_CONTROLADO.HeaderText = "X_CONTROLADO"
        Me.X_CONTROLADO.Name = "X_CONTROLADO"
        Me.X_CONTROLADO.Visible = False
        '
        'IM_FOTO
        '
        Me.IM_FOTO.DataPropertyName = "IM_FOTO"
        Me.IM_FOTO.HeaderText = "IM_FOTO"
        Me.IM_FOTO.Name = "IM_FOTO"
        Me.IM_FOTO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.IM_FOTO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.IM_FOTO.Visible = False
        '
        'NR_INDICE_CALCULO_QUANTIDADE_PESO
        '
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.DataPropertyName = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.HeaderText = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.Name = "NR_INDICE_CALCULO_QUANTIDADE_PESO"
        Me.NR_INDICE_CALCULO_QUANTIDADE_PESO.Visible = False
        '
        'VL_VENDA_DOIS
        '
        Me.VL_VENDA_DOIS.DataPropertyName = "VL_VENDA_DOIS"
        Me.VL_VENDA_DOIS.HeaderText = "VL_VENDA_DOIS"
        Me.VL_VENDA_DOIS.Name = "VL_VENDA_DOIS"
        Me.VL_VENDA_DOIS.Visible = False
        '
        'VL_CUSTO_GERENCIAL
        '
        Me.VL_CUSTO_GERENCIAL.DataPropertyName = "VL_CUSTO_GERENCIAL"
        Me.VL_CUSTO_GERENCIAL.HeaderText = "VL_CUSTO_GERENCIAL"
        Me.VL_CUSTO_GERENCIAL.Name = "VL_CUSTO_GERENCIAL"
        Me.VL_CUSTO_GERENCIAL.Visible = False
        '
        'X_AGROTOXICO
        '
        Me.X_AGROTOXICO.DataPropertyName = "X_AGROTOXICO"
        Me.X_AGROTOXICO.HeaderText = "X_AGROTOXICO"
        Me.X_AGROTOXICO.Name = "X_AGROTOXICO"
        Me.X_AGROTOXICO.ReadOnly = True
        Me.X_AGROTOXICO.Visible = False
        '
        'frm_PesqMateriais
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1249, 646)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frm_PesqMateriais"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consulta Tabela de Produtos"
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
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_Texto As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_Metodo As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Campos As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_MultiSelecao As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents sta_Info As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Pesquisa As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents CD_MATERIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_MINIMO_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_CODBARRA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ABREVIATURA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_MARCA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_ESTOQUE_DISPONIVEL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_ATUALIZACAO_VL_VENDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AL_IPI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_PERCENTUAL_RED_ICMS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_INDICADOR_PRODUCAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_SITTRIBUTARIA_ECF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_INDICADOR_ARREDONDAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AL_ICMS_DENTRO_UF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL_NF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_CEST As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_NCM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_PERCENTUAL_COMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_OBSNF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_CERTIFICADO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_CONTROLADO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IM_FOTO As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents NR_INDICE_CALCULO_QUANTIDADE_PESO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_VENDA_DOIS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO_GERENCIAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_AGROTOXICO As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
