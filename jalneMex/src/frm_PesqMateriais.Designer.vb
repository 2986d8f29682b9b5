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
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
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
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CODBARRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ABREVIATURA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MARCA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_INDICE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PESO_LIQUIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOCALIZACAO_ESTOQUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_DISPONIVEL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ESTOQUE_MINIMO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_IPI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_RED_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PERCENTUAL_COMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_MEDIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_REPOSICAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CERTIFICADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UF_CERTIFICADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CONTROLADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBSNF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PESO_BRUTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_ICMS_DENTRO_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA_DOIS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_GERENCIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_AGROTOXICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_MINIMO_VENDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_NCM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_CUSTO_REPOSICAO_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_VENDA_DOIS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_EXIBIR_OBSERVACAO_RENASEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IM_FOTO = New System.Windows.Forms.DataGridViewImageColumn()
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
        Me.Panel1.Size = New System.Drawing.Size(1207, 96)
        Me.Panel1.TabIndex = 14
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_MultiSelecao, Me.ToolStripSeparator1, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.btn_Informacao, Me.btn_Sair})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(1207, 25)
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
        Me.BindingNavigatorMoveFirstItem.Text = "of {0}"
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
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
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
        Me.txt_Texto.TabIndex = 0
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
        Me.cmb_Metodo.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Metodo.TabIndex = 3
        '
        'cmb_Campos
        '
        Me.cmb_Campos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Campos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Campos.FormattingEnabled = True
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "MATERIAL", "MATERIAL NF", "CÓDIGO DE BARRAS", "CÓDIGO DE IDENTIFICAÇÃO", "SUB-GRUPO", "MARCA"})
        Me.cmb_Campos.Location = New System.Drawing.Point(61, 44)
        Me.cmb_Campos.Name = "cmb_Campos"
        Me.cmb_Campos.Size = New System.Drawing.Size(173, 21)
        Me.cmb_Campos.TabIndex = 2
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
        Me.Panel2.Location = New System.Drawing.Point(0, 374)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1207, 0)
        Me.Panel2.TabIndex = 15
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 352)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(1207, 22)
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
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_MATERIAL, Me.CD_IDENTIFICACAO, Me.CD_CODBARRA, Me.DS_MATERIAL, Me.DS_ABREVIATURA, Me.DS_MARCA, Me.NR_INDICE, Me.NR_PESO_LIQUIDO, Me.DS_LOCALIZACAO_ESTOQUE, Me.NR_ESTOQUE_DISPONIVEL, Me.NR_ESTOQUE_MINIMO, Me.VL_VENDA, Me.AL_IPI, Me.NR_PERCENTUAL_RED_ICMS, Me.NR_PERCENTUAL_COMISSAO, Me.VL_CUSTO_MEDIO, Me.VL_CUSTO_REPOSICAO, Me.NR_CERTIFICADO, Me.DS_UF_CERTIFICADO, Me.X_CONTROLADO, Me.DS_OBSNF, Me.NR_PESO_BRUTO, Me.AL_ICMS_DENTRO_UF, Me.VL_VENDA_DOIS, Me.VL_CUSTO_GERENCIAL, Me.NR_MARGEM_SITUACAO_TRIBUTARIA, Me.X_AGROTOXICO, Me.DS_MATERIAL_NF, Me.VL_MINIMO_VENDA, Me.CD_NCM, Me.VL_CUSTO_REPOSICAO_MATERIAL, Me.VL_VENDA_DOIS_MATERIAL, Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO, Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO, Me.X_EXIBIR_OBSERVACAO_RENASEM, Me.CD_SUBGRUPO, Me.DS_SUBGRUPO, Me.IM_FOTO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 96)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pesquisa.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Pesquisa.RowTemplate.Height = 16
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1207, 256)
        Me.dgv_Pesquisa.TabIndex = 29
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_MATERIAL.FillWeight = 10.15228!
        Me.CD_MATERIAL.HeaderText = "Cód."
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identific."
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.Width = 120
        '
        'CD_CODBARRA
        '
        Me.CD_CODBARRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CODBARRA.DataPropertyName = "CD_CODBARRA"
        Me.CD_CODBARRA.HeaderText = "Cód. Barras"
        Me.CD_CODBARRA.Name = "CD_CODBARRA"
        Me.CD_CODBARRA.Width = 125
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL.FillWeight = 189.8477!
        Me.DS_MATERIAL.HeaderText = "Material"
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        '
        'DS_ABREVIATURA
        '
        Me.DS_ABREVIATURA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ABREVIATURA.DataPropertyName = "DS_ABREVIATURA"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_ABREVIATURA.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_ABREVIATURA.HeaderText = "UND"
        Me.DS_ABREVIATURA.Name = "DS_ABREVIATURA"
        Me.DS_ABREVIATURA.Width = 35
        '
        'DS_MARCA
        '
        Me.DS_MARCA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_MARCA.DataPropertyName = "DS_MARCA"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.Format = "d"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.DS_MARCA.DefaultCellStyle = DataGridViewCellStyle5
        Me.DS_MARCA.HeaderText = "Marca"
        Me.DS_MARCA.Name = "DS_MARCA"
        Me.DS_MARCA.Width = 150
        '
        'NR_INDICE
        '
        Me.NR_INDICE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_INDICE.DataPropertyName = "NR_INDICE"
        Me.NR_INDICE.HeaderText = "Índice"
        Me.NR_INDICE.Name = "NR_INDICE"
        Me.NR_INDICE.Width = 55
        '
        'NR_PESO_LIQUIDO
        '
        Me.NR_PESO_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PESO_LIQUIDO.DataPropertyName = "NR_PESO_LIQUIDO"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_PESO_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle6
        Me.NR_PESO_LIQUIDO.HeaderText = "P. Liquido"
        Me.NR_PESO_LIQUIDO.Name = "NR_PESO_LIQUIDO"
        Me.NR_PESO_LIQUIDO.Width = 90
        '
        'DS_LOCALIZACAO_ESTOQUE
        '
        Me.DS_LOCALIZACAO_ESTOQUE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOCALIZACAO_ESTOQUE.DataPropertyName = "DS_LOCALIZACAO_ESTOQUE"
        Me.DS_LOCALIZACAO_ESTOQUE.HeaderText = "Local Estoque"
        Me.DS_LOCALIZACAO_ESTOQUE.Name = "DS_LOCALIZACAO_ESTOQUE"
        Me.DS_LOCALIZACAO_ESTOQUE.Width = 125
        '
        'NR_ESTOQUE_DISPONIVEL
        '
        Me.NR_ESTOQUE_DISPONIVEL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_DISPONIVEL.DataPropertyName = "NR_ESTOQUE_DISPONIVEL"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.NR_ESTOQUE_DISPONIVEL.DefaultCellStyle = DataGridViewCellStyle7
        Me.NR_ESTOQUE_DISPONIVEL.HeaderText = "Estoque"
        Me.NR_ESTOQUE_DISPONIVEL.Name = "NR_ESTOQUE_DISPONIVEL"
        Me.NR_ESTOQUE_DISPONIVEL.Width = 111
        '
        'NR_ESTOQUE_MINIMO
        '
        Me.NR_ESTOQUE_MINIMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ESTOQUE_MINIMO.DataPropertyName = "NR_ESTOQUE_MINIMO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.NR_ESTOQUE_MINIMO.DefaultCellStyle = DataGridViewCellStyle8
        Me.NR_ESTOQUE_MINIMO.HeaderText = "Estoque Mínimo"
        Me.NR_ESTOQUE_MINIMO.Name = "NR_ESTOQUE_MINIMO"
        Me.NR_ESTOQUE_MINIMO.Width = 125
        '
        'VL_VENDA
        '
        Me.VL_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA.DataPropertyName = "VL_VENDA"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.VL_VENDA.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_VENDA.HeaderText = "Valor"
        Me.VL_VENDA.Name = "VL_VENDA"
        Me.VL_VENDA.Width = 111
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
        'NR_PERCENTUAL_COMISSAO
        '
        Me.NR_PERCENTUAL_COMISSAO.DataPropertyName = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.HeaderText = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.Name = "NR_PERCENTUAL_COMISSAO"
        Me.NR_PERCENTUAL_COMISSAO.Visible = False
        '
        'VL_CUSTO_MEDIO
        '
        Me.VL_CUSTO_MEDIO.DataPropertyName = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.HeaderText = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.Name = "VL_CUSTO_MEDIO"
        Me.VL_CUSTO_MEDIO.Visible = False
        '
        'VL_CUSTO_REPOSICAO
        '
        Me.VL_CUSTO_REPOSICAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_REPOSICAO.DataPropertyName = "VL_CUSTO_REPOSICAO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.VL_CUSTO_REPOSICAO.DefaultCellStyle = DataGridViewCellStyle10
        Me.VL_CUSTO_REPOSICAO.HeaderText = "VL_CUSTO_REPOSICAO"
        Me.VL_CUSTO_REPOSICAO.Name = "VL_CUSTO_REPOSICAO"
        Me.VL_CUSTO_REPOSICAO.Visible = False
        Me.VL_CUSTO_REPOSICAO.Width = 140
        '
        'NR_CERTIFICADO
        '
        Me.NR_CERTIFICADO.DataPropertyName = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.HeaderText = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.Name = "NR_CERTIFICADO"
        Me.NR_CERTIFICADO.Visible = False
        '
        'DS_UF_CERTIFICADO
        '
        Me.DS_UF_CERTIFICADO.DataPropertyName = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.HeaderText = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.Name = "DS_UF_CERTIFICADO"
        Me.DS_UF_CERTIFICADO.Visible = False
        '
        'X_CONTROLADO
        '
        Me.X_CONTROLADO.DataPropertyName = "X_CONTROLADO"
        Me.X_CONTROLADO.HeaderText = "X_CONTROLADO"
        Me.X_CONTROLADO.Name = "X_CONTROLADO"
        Me.X_CONTROLADO.Visible = False
        '
        'DS_OBSNF
        '
        Me.DS_OBSNF.DataPropertyName = "DS_OBSNF"
        Me.DS_OBSNF.HeaderText = "DS_OBSNF"
        Me.DS_OBSNF.Name = "DS_OBSNF"
        Me.DS_OBSNF.Visible = False
        '
        'NR_PESO_BRUTO
        '
        Me.NR_PESO_BRUTO.DataPropertyName = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.HeaderText = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.Name = "NR_PESO_BRUTO"
        Me.NR_PESO_BRUTO.Visible = False
        '
        'AL_ICMS_DENTRO_UF
        '
        Me.AL_ICMS_DENTRO_UF.DataPropertyName = "AL_ICMS_DENTRO_UF"
        Me.AL_ICMS_DENTRO_UF.HeaderText = "AL_ICMS_DENTRO_UF"
        Me.AL_ICMS_DENTRO_UF.Name = "AL_ICMS_DENTRO_UF"
        Me.AL_ICMS_DENTRO_UF.Visible = False
        '
        'VL_VENDA_DOIS
        '
        Me.VL_VENDA_DOIS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA_DOIS.DataPropertyName = "VL_VENDA_DOIS"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "N2"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.VL_VENDA_DOIS.DefaultCellStyle = DataGridViewCellStyle11
        Me.VL_VENDA_DOIS.HeaderText = "Vl. Venda Dois"
        Me.VL_VENDA_DOIS.Name = "VL_VENDA_DOIS"
        Me.VL_VENDA_DOIS.Visible = False
        Me.VL_VENDA_DOIS.Width = 125
        '
        'VL_CUSTO_GERENCIAL
        '
        Me.VL_CUSTO_GERENCIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_GERENCIAL.DataPropertyName = "VL_CUSTO_GERENCIAL"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.VL_CUSTO_GERENCIAL.DefaultCellStyle = DataGridViewCellStyle12
        Me.VL_CUSTO_GERENCIAL.HeaderText = "Vl. Custo Gerencial"
        Me.VL_CUSTO_GERENCIAL.Name = "VL_CUSTO_GERENCIAL"
        Me.VL_CUSTO_GERENCIAL.Width = 135
        '
        'NR_MARGEM_SITUACAO_TRIBUTARIA
        '
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.DataPropertyName = "NR_MARGEM_SITUACAO_TRIBUTARIA"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.HeaderText = "NR_MARGEM_SITUACAO_TRIBUTARIA"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.Name = "NR_MARGEM_SITUACAO_TRIBUTARIA"
        Me.NR_MARGEM_SITUACAO_TRIBUTARIA.Visible = False
        '
        'X_AGROTOXICO
        '
        Me.X_AGROTOXICO.DataPropertyName = "X_AGROTOXICO"
        Me.X_AGROTOXICO.HeaderText = "X_AGROTOXICO"
        Me.X_AGROTOXICO.Name = "X_AGROTOXICO"
        Me.X_AGROTOXICO.Visible = False
        '
        'DS_MATERIAL_NF
        '
        Me.DS_MATERIAL_NF.DataPropertyName = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.HeaderText = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.Name = "DS_MATERIAL_NF"
        Me.DS_MATERIAL_NF.Visible = False
        '
        'VL_MINIMO_VENDA
        '
        Me.VL_MINIMO_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_MINIMO_VENDA.DataPropertyName = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.HeaderText = "Vl. Mín. Venda"
        Me.VL_MINIMO_VENDA.Name = "VL_MINIMO_VENDA"
        Me.VL_MINIMO_VENDA.Width = 110
        '
        'CD_NCM
        '
        Me.CD_NCM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_NCM.DataPropertyName = "CD_NCM"
        Me.CD_NCM.HeaderText = "NCM"
        Me.CD_NCM.Name = "CD_NCM"
        Me.CD_NCM.Width = 75
        '
        'VL_CUSTO_REPOSICAO_MATERIAL
        '
        Me.VL_CUSTO_REPOSICAO_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_REPOSICAO_MATERIAL.DataPropertyName = "VL_CUSTO_REPOSICAO"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N2"
        DataGridViewCellStyle13.NullValue = Nothing
        Me.VL_CUSTO_REPOSICAO_MATERIAL.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_CUSTO_REPOSICAO_MATERIAL.HeaderText = "Vl. Custo Reposição"
        Me.VL_CUSTO_REPOSICAO_MATERIAL.Name = "VL_CUSTO_REPOSICAO_MATERIAL"
        Me.VL_CUSTO_REPOSICAO_MATERIAL.Width = 140
        '
        'VL_VENDA_DOIS_MATERIAL
        '
        Me.VL_VENDA_DOIS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA_DOIS_MATERIAL.DataPropertyName = "VL_VENDA_DOIS"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "N2"
        DataGridViewCellStyle14.NullValue = Nothing
        Me.VL_VENDA_DOIS_MATERIAL.DefaultCellStyle = DataGridViewCellStyle14
        Me.VL_VENDA_DOIS_MATERIAL.HeaderText = "Vl. Venda Dois"
        Me.VL_VENDA_DOIS_MATERIAL.Name = "VL_VENDA_DOIS_MATERIAL"
        Me.VL_VENDA_DOIS_MATERIAL.Width = 110
        '
        'CD_LOCALIZACAO_ESTOQUE_CADASTRO
        '
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.DataPropertyName = "CD_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.HeaderText = "Cód."
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.Name = "CD_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.CD_LOCALIZACAO_ESTOQUE_CADASTRO.Width = 40
        '
        'DS_LOCALIZACAO_ESTOQUE_CADASTRO
        '
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.DataPropertyName = "DS_LOCALIZACAO_ESTOQUE_CADASTRO"
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.HeaderText = "Loc. Estoq."
        Me.DS_LOCALIZACAO_ESTOQUE_CADASTRO.Name = "DS_LOCALIZACAO_ESTOQUE_CADASTRO"
        '
        'X_EXIBIR_OBSERVACAO_RENASEM
        '
        Me.X_EXIBIR_OBSERVACAO_RENASEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_EXIBIR_OBSERVACAO_RENASEM.DataPropertyName = "X_EXIBIR_OBSERVACAO_RENASEM"
        Me.X_EXIBIR_OBSERVACAO_RENASEM.HeaderText = "Obs. Renasem"
        Me.X_EXIBIR_OBSERVACAO_RENASEM.Name = "X_EXIBIR_OBSERVACAO_RENASEM"
        Me.X_EXIBIR_OBSERVACAO_RENASEM.Visible = False
        Me.X_EXIBIR_OBSERVACAO_RENASEM.Width = 115
        '
        'CD_SUBGRUPO
        '
        Me.CD_SUBGRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SUBGRUPO.DataPropertyName = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.HeaderText = "Cód."
        Me.CD_SUBGRUPO.Name = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.Width = 40
        '
        'DS_SUBGRUPO
        '
        Me.DS_SUBGRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SUBGRUPO.DataPropertyName = "DS_SUBGRUPO"
        Me.DS_SUBGRUPO.HeaderText = "SubGrupo"
        Me.DS_SUBGRUPO.Name = "DS_SUBGRUPO"
        '
        'IM_FOTO
        '
        Me.IM_FOTO.DataPropertyName = "IM_FOTO"
        Me.IM_FOTO.HeaderText = "IM_FOTO"
        Me.IM_FOTO.Name = "IM_FOTO"
        Me.IM_FOTO.Visible = False
        '
        'frm_PesqMateriais
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1207, 374)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frm_PesqMateriais"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa Materiais"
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
    Friend WithEvents btn_Informacao As ToolStripButton
    Friend WithEvents CD_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents CD_IDENTIFICACAO As DataGridViewTextBoxColumn
    Friend WithEvents CD_CODBARRA As DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents DS_ABREVIATURA As DataGridViewTextBoxColumn
    Friend WithEvents DS_MARCA As DataGridViewTextBoxColumn
    Friend WithEvents NR_INDICE As DataGridViewTextBoxColumn
    Friend WithEvents NR_PESO_LIQUIDO As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOCALIZACAO_ESTOQUE As DataGridViewTextBoxColumn
    Friend WithEvents NR_ESTOQUE_DISPONIVEL As DataGridViewTextBoxColumn
    Friend WithEvents NR_ESTOQUE_MINIMO As DataGridViewTextBoxColumn
    Friend WithEvents VL_VENDA As DataGridViewTextBoxColumn
    Friend WithEvents AL_IPI As DataGridViewTextBoxColumn
    Friend WithEvents NR_PERCENTUAL_RED_ICMS As DataGridViewTextBoxColumn
    Friend WithEvents NR_PERCENTUAL_COMISSAO As DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO_MEDIO As DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO_REPOSICAO As DataGridViewTextBoxColumn
    Friend WithEvents NR_CERTIFICADO As DataGridViewTextBoxColumn
    Friend WithEvents DS_UF_CERTIFICADO As DataGridViewTextBoxColumn
    Friend WithEvents X_CONTROLADO As DataGridViewTextBoxColumn
    Friend WithEvents DS_OBSNF As DataGridViewTextBoxColumn
    Friend WithEvents NR_PESO_BRUTO As DataGridViewTextBoxColumn
    Friend WithEvents AL_ICMS_DENTRO_UF As DataGridViewTextBoxColumn
    Friend WithEvents VL_VENDA_DOIS As DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO_GERENCIAL As DataGridViewTextBoxColumn
    Friend WithEvents NR_MARGEM_SITUACAO_TRIBUTARIA As DataGridViewTextBoxColumn
    Friend WithEvents X_AGROTOXICO As DataGridViewTextBoxColumn
    Friend WithEvents DS_MATERIAL_NF As DataGridViewTextBoxColumn
    Friend WithEvents VL_MINIMO_VENDA As DataGridViewTextBoxColumn
    Friend WithEvents CD_NCM As DataGridViewTextBoxColumn
    Friend WithEvents VL_CUSTO_REPOSICAO_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_VENDA_DOIS_MATERIAL As DataGridViewTextBoxColumn
    Friend WithEvents CD_LOCALIZACAO_ESTOQUE_CADASTRO As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOCALIZACAO_ESTOQUE_CADASTRO As DataGridViewTextBoxColumn
    Friend WithEvents X_EXIBIR_OBSERVACAO_RENASEM As DataGridViewTextBoxColumn
    Friend WithEvents CD_SUBGRUPO As DataGridViewTextBoxColumn
    Friend WithEvents DS_SUBGRUPO As DataGridViewTextBoxColumn
    Friend WithEvents IM_FOTO As DataGridViewImageColumn
End Class
