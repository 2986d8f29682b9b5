<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Consulta_Pendencias_Serasa
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Consulta_Pendencias_Serasa))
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
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Limpar = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.gb_Filtro = New System.Windows.Forms.GroupBox()
        Me.lbl_NrCPFCNPJ = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.pnl_Titulos = New System.Windows.Forms.Panel()
        Me.tab_Titulos = New System.Windows.Forms.TabControl()
        Me.tab_Pendencias_Financeiras = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias_Financeiras = New System.Windows.Forms.DataGridView()
        Me.tab_Pendecias_Varejo = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias_Varejo = New System.Windows.Forms.DataGridView()
        Me.tab_Pendencias_Bacen = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias_Bacen = New System.Windows.Forms.DataGridView()
        Me.tab_Alertas = New System.Windows.Forms.TabPage()
        Me.dgv_Pendencias_Alertas = New System.Windows.Forms.DataGridView()
        Me.DS_PENDENCIAS_VAREJO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_VAREJO_SIGLA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_AVALISTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_VALOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_MENSAGEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_DDD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_PENDENCIAS_ALERTA_FONE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.gb_Filtro.SuspendLayout()
        Me.pnl_Titulos.SuspendLayout()
        Me.tab_Titulos.SuspendLayout()
        Me.tab_Pendencias_Financeiras.SuspendLayout()
        CType(Me.dgv_Pendencias_Financeiras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Pendecias_Varejo.SuspendLayout()
        CType(Me.dgv_Pendencias_Varejo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Pendencias_Bacen.SuspendLayout()
        CType(Me.dgv_Pendencias_Bacen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Alertas.SuspendLayout()
        CType(Me.dgv_Pendencias_Alertas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(38, 22)
        Me.BindingNavigatorCountItem.Text = "de {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number de items"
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
        'nav_Bar
        '
        Me.nav_Bar.AddNewItem = Nothing
        Me.nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar.CountItem = Me.ToolStripLabel1
        Me.nav_Bar.DeleteItem = Nothing
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Limpar, Me.separador1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator3, Me.btn_Sair, Me.separador4})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(999, 25)
        Me.nav_Bar.TabIndex = 0
        Me.nav_Bar.Text = "BindingNavigator1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(37, 22)
        Me.ToolStripLabel1.Text = "de {0}"
        Me.ToolStripLabel1.ToolTipText = "Total number de items"
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.ToolTipText = "Ajuda"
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
        'btn_Limpar
        '
        Me.btn_Limpar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Limpar.Image = CType(resources.GetObject("btn_Limpar.Image"), System.Drawing.Image)
        Me.btn_Limpar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Limpar.Name = "btn_Limpar"
        Me.btn_Limpar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Limpar.ToolTipText = "Limpar Campos"
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Move first"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Move previous"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AccessibleName = "Position"
        Me.ToolStripTextBox1.AutoSize = False
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(50, 21)
        Me.ToolStripTextBox1.Text = "0"
        Me.ToolStripTextBox1.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolStripTextBox1.ToolTipText = "Posição Atual"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Move next"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Move last"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        Me.btn_Sair.ToolTipText = "Fechar Janela Atual"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'gb_Filtro
        '
        Me.gb_Filtro.Controls.Add(Me.lbl_NrCPFCNPJ)
        Me.gb_Filtro.Controls.Add(Me.lbl_Entidade)
        Me.gb_Filtro.Controls.Add(Me.btn_Entidade)
        Me.gb_Filtro.Controls.Add(Me.Label2)
        Me.gb_Filtro.Controls.Add(Me.txt_Entidade)
        Me.gb_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_Filtro.Location = New System.Drawing.Point(0, 25)
        Me.gb_Filtro.Name = "gb_Filtro"
        Me.gb_Filtro.Size = New System.Drawing.Size(999, 71)
        Me.gb_Filtro.TabIndex = 1
        Me.gb_Filtro.TabStop = False
        Me.gb_Filtro.Text = " Filtros "
        '
        'lbl_NrCPFCNPJ
        '
        Me.lbl_NrCPFCNPJ.AutoSize = True
        Me.lbl_NrCPFCNPJ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrCPFCNPJ.Location = New System.Drawing.Point(168, 46)
        Me.lbl_NrCPFCNPJ.Name = "lbl_NrCPFCNPJ"
        Me.lbl_NrCPFCNPJ.Size = New System.Drawing.Size(60, 13)
        Me.lbl_NrCPFCNPJ.TabIndex = 97
        Me.lbl_NrCPFCNPJ.Text = "CPF/CNPJ"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(168, 24)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 2
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(140, 19)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade.TabIndex = 1
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(23, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 96
        Me.Label2.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(78, 20)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 0
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Titulos
        '
        Me.pnl_Titulos.Controls.Add(Me.tab_Titulos)
        Me.pnl_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Titulos.Location = New System.Drawing.Point(0, 96)
        Me.pnl_Titulos.Name = "pnl_Titulos"
        Me.pnl_Titulos.Size = New System.Drawing.Size(999, 369)
        Me.pnl_Titulos.TabIndex = 103
        '
        'tab_Titulos
        '
        Me.tab_Titulos.Controls.Add(Me.tab_Pendencias_Financeiras)
        Me.tab_Titulos.Controls.Add(Me.tab_Pendecias_Varejo)
        Me.tab_Titulos.Controls.Add(Me.tab_Pendencias_Bacen)
        Me.tab_Titulos.Controls.Add(Me.tab_Alertas)
        Me.tab_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Titulos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Titulos.Location = New System.Drawing.Point(0, 0)
        Me.tab_Titulos.Name = "tab_Titulos"
        Me.tab_Titulos.SelectedIndex = 0
        Me.tab_Titulos.Size = New System.Drawing.Size(999, 369)
        Me.tab_Titulos.TabIndex = 0
        '
        'tab_Pendencias_Financeiras
        '
        Me.tab_Pendencias_Financeiras.Controls.Add(Me.dgv_Pendencias_Financeiras)
        Me.tab_Pendencias_Financeiras.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendencias_Financeiras.Name = "tab_Pendencias_Financeiras"
        Me.tab_Pendencias_Financeiras.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendencias_Financeiras.Size = New System.Drawing.Size(991, 343)
        Me.tab_Pendencias_Financeiras.TabIndex = 0
        Me.tab_Pendencias_Financeiras.Text = "Pendências Financeiras"
        Me.tab_Pendencias_Financeiras.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias_Financeiras
        '
        Me.dgv_Pendencias_Financeiras.AllowUserToAddRows = False
        Me.dgv_Pendencias_Financeiras.AllowUserToDeleteRows = False
        Me.dgv_Pendencias_Financeiras.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias_Financeiras.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias_Financeiras.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pendencias_Financeiras.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_PENDENCIA_FINANCEIRA_ITEM, Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA, Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA, Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE, Me.DS_PENDENCIA_FINANCEIRA_AVALISTA, Me.DS_PENDENCIA_FINANCEIRA_VALOR, Me.DS_PENDENCIA_FINANCEIRA_CONTRATO, Me.DS_PENDENCIA_FINANCEIRA_ORIGEM, Me.DS_PENDENCIA_FINANCEIRA_SIGLA})
        Me.dgv_Pendencias_Financeiras.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias_Financeiras.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias_Financeiras.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias_Financeiras.MultiSelect = False
        Me.dgv_Pendencias_Financeiras.Name = "dgv_Pendencias_Financeiras"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias_Financeiras.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Pendencias_Financeiras.RowTemplate.Height = 16
        Me.dgv_Pendencias_Financeiras.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias_Financeiras.Size = New System.Drawing.Size(985, 337)
        Me.dgv_Pendencias_Financeiras.TabIndex = 0
        '
        'tab_Pendecias_Varejo
        '
        Me.tab_Pendecias_Varejo.Controls.Add(Me.dgv_Pendencias_Varejo)
        Me.tab_Pendecias_Varejo.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendecias_Varejo.Name = "tab_Pendecias_Varejo"
        Me.tab_Pendecias_Varejo.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendecias_Varejo.Size = New System.Drawing.Size(991, 343)
        Me.tab_Pendecias_Varejo.TabIndex = 1
        Me.tab_Pendecias_Varejo.Text = "Pendências Varejo"
        Me.tab_Pendecias_Varejo.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias_Varejo
        '
        Me.dgv_Pendencias_Varejo.AllowUserToAddRows = False
        Me.dgv_Pendencias_Varejo.AllowUserToDeleteRows = False
        Me.dgv_Pendencias_Varejo.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias_Varejo.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias_Varejo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pendencias_Varejo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_PENDENCIAS_VAREJO_ITEM, Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA, Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA, Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA, Me.DS_PENDENCIAS_VAREJO_SIGLA, Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL})
        Me.dgv_Pendencias_Varejo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias_Varejo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias_Varejo.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias_Varejo.MultiSelect = False
        Me.dgv_Pendencias_Varejo.Name = "dgv_Pendencias_Varejo"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias_Varejo.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Pendencias_Varejo.RowTemplate.Height = 16
        Me.dgv_Pendencias_Varejo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias_Varejo.Size = New System.Drawing.Size(985, 337)
        Me.dgv_Pendencias_Varejo.TabIndex = 1
        '
        'tab_Pendencias_Bacen
        '
        Me.tab_Pendencias_Bacen.Controls.Add(Me.dgv_Pendencias_Bacen)
        Me.tab_Pendencias_Bacen.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendencias_Bacen.Name = "tab_Pendencias_Bacen"
        Me.tab_Pendencias_Bacen.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendencias_Bacen.Size = New System.Drawing.Size(991, 343)
        Me.tab_Pendencias_Bacen.TabIndex = 2
        Me.tab_Pendencias_Bacen.Text = "Pendências Bacen"
        Me.tab_Pendencias_Bacen.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias_Bacen
        '
        Me.dgv_Pendencias_Bacen.AllowUserToAddRows = False
        Me.dgv_Pendencias_Bacen.AllowUserToDeleteRows = False
        Me.dgv_Pendencias_Bacen.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias_Bacen.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias_Bacen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pendencias_Bacen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_PENDENCIAS_BACEN_ITEM, Me.DS_PENDENCIAS_BACEN_DT_CONSULTA, Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO, Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA, Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA, Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE, Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO})
        Me.dgv_Pendencias_Bacen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias_Bacen.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias_Bacen.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias_Bacen.MultiSelect = False
        Me.dgv_Pendencias_Bacen.Name = "dgv_Pendencias_Bacen"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias_Bacen.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_Pendencias_Bacen.RowTemplate.Height = 16
        Me.dgv_Pendencias_Bacen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias_Bacen.Size = New System.Drawing.Size(985, 337)
        Me.dgv_Pendencias_Bacen.TabIndex = 2
        '
        'tab_Alertas
        '
        Me.tab_Alertas.Controls.Add(Me.dgv_Pendencias_Alertas)
        Me.tab_Alertas.Location = New System.Drawing.Point(4, 22)
        Me.tab_Alertas.Name = "tab_Alertas"
        Me.tab_Alertas.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Alertas.Size = New System.Drawing.Size(991, 343)
        Me.tab_Alertas.TabIndex = 3
        Me.tab_Alertas.Text = "Alertas"
        Me.tab_Alertas.UseVisualStyleBackColor = True
        '
        'dgv_Pendencias_Alertas
        '
        Me.dgv_Pendencias_Alertas.AllowUserToAddRows = False
        Me.dgv_Pendencias_Alertas.AllowUserToDeleteRows = False
        Me.dgv_Pendencias_Alertas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pendencias_Alertas.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pendencias_Alertas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pendencias_Alertas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_PENDENCIAS_ALERTA_ITEM, Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA, Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS, Me.DS_PENDENCIAS_ALERTA_MENSAGEM, Me.DS_PENDENCIAS_ALERTA_DDD, Me.DS_PENDENCIAS_ALERTA_FONE})
        Me.dgv_Pendencias_Alertas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pendencias_Alertas.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pendencias_Alertas.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Pendencias_Alertas.MultiSelect = False
        Me.dgv_Pendencias_Alertas.Name = "dgv_Pendencias_Alertas"
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pendencias_Alertas.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv_Pendencias_Alertas.RowTemplate.Height = 16
        Me.dgv_Pendencias_Alertas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pendencias_Alertas.Size = New System.Drawing.Size(985, 337)
        Me.dgv_Pendencias_Alertas.TabIndex = 2
        '
        'DS_PENDENCIAS_VAREJO_ITEM
        '
        Me.DS_PENDENCIAS_VAREJO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_VAREJO_ITEM.DataPropertyName = "ITEM"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_VAREJO_ITEM.DefaultCellStyle = DataGridViewCellStyle5
        Me.DS_PENDENCIAS_VAREJO_ITEM.HeaderText = "Item"
        Me.DS_PENDENCIAS_VAREJO_ITEM.Name = "DS_PENDENCIAS_VAREJO_ITEM"
        Me.DS_PENDENCIAS_VAREJO_ITEM.Visible = False
        Me.DS_PENDENCIAS_VAREJO_ITEM.Width = 50
        '
        'DS_PENDENCIAS_VAREJO_DT_CONSULTA
        '
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA.DataPropertyName = "DT_CONSULTA"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA.DefaultCellStyle = DataGridViewCellStyle6
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA.HeaderText = "Dt. Consulta"
        Me.DS_PENDENCIAS_VAREJO_DT_CONSULTA.Name = "DS_PENDENCIAS_VAREJO_DT_CONSULTA"
        '
        'DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA
        '
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA.DataPropertyName = "AGENCIA"
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA.HeaderText = "Agência"
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA.Name = "DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA"
        Me.DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA.Width = 200
        '
        'DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA
        '
        Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA.DataPropertyName = "ORIGEMOCORRENCIA"
        Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA.HeaderText = "Origem Ocorrência"
        Me.DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA.Name = "DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA"
        '
        'DS_PENDENCIAS_VAREJO_SIGLA
        '
        Me.DS_PENDENCIAS_VAREJO_SIGLA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_VAREJO_SIGLA.DataPropertyName = "SIGLA"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_VAREJO_SIGLA.DefaultCellStyle = DataGridViewCellStyle7
        Me.DS_PENDENCIAS_VAREJO_SIGLA.HeaderText = "Sigla"
        Me.DS_PENDENCIAS_VAREJO_SIGLA.Name = "DS_PENDENCIAS_VAREJO_SIGLA"
        Me.DS_PENDENCIAS_VAREJO_SIGLA.Width = 40
        '
        'DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL
        '
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL.DataPropertyName = "NUMEROLOJAFILIAL"
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL.HeaderText = "Número Loja Filial"
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL.Name = "DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL"
        Me.DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL.Width = 150
        '
        'DS_PENDENCIA_FINANCEIRA_ITEM
        '
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.DataPropertyName = "ITEM"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.DefaultCellStyle = DataGridViewCellStyle8
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.HeaderText = "Item"
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.Name = "DS_PENDENCIA_FINANCEIRA_ITEM"
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.Visible = False
        Me.DS_PENDENCIA_FINANCEIRA_ITEM.Width = 50
        '
        'DS_PENDENCIA_FINANCEIRA_DT_CONSULTA
        '
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.DataPropertyName = "DT_CONSULTA"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.DefaultCellStyle = DataGridViewCellStyle9
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.HeaderText = "Dt. Consulta"
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.Name = "DS_PENDENCIA_FINANCEIRA_DT_CONSULTA"
        Me.DS_PENDENCIA_FINANCEIRA_DT_CONSULTA.Width = 98
        '
        'DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA
        '
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.DataPropertyName = "DATAOCORRENCIA"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.DefaultCellStyle = DataGridViewCellStyle10
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.HeaderText = "Data Ocorrência"
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.Name = "DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA"
        Me.DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA.Width = 125
        '
        'DS_PENDENCIA_FINANCEIRA_MODALIDADE
        '
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE.DataPropertyName = "MODALIDADE"
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE.HeaderText = "Modalidade"
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE.Name = "DS_PENDENCIA_FINANCEIRA_MODALIDADE"
        Me.DS_PENDENCIA_FINANCEIRA_MODALIDADE.Width = 95
        '
        'DS_PENDENCIA_FINANCEIRA_AVALISTA
        '
        Me.DS_PENDENCIA_FINANCEIRA_AVALISTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PENDENCIA_FINANCEIRA_AVALISTA.DataPropertyName = "AVALISTA"
        Me.DS_PENDENCIA_FINANCEIRA_AVALISTA.HeaderText = "Avalista"
        Me.DS_PENDENCIA_FINANCEIRA_AVALISTA.Name = "DS_PENDENCIA_FINANCEIRA_AVALISTA"
        '
        'DS_PENDENCIA_FINANCEIRA_VALOR
        '
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.DataPropertyName = "VALOR"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.DefaultCellStyle = DataGridViewCellStyle11
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.HeaderText = "Valor"
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.Name = "DS_PENDENCIA_FINANCEIRA_VALOR"
        Me.DS_PENDENCIA_FINANCEIRA_VALOR.Width = 115
        '
        'DS_PENDENCIA_FINANCEIRA_CONTRATO
        '
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO.DataPropertyName = "CONTRATO"
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO.HeaderText = "Contrato"
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO.Name = "DS_PENDENCIA_FINANCEIRA_CONTRATO"
        Me.DS_PENDENCIA_FINANCEIRA_CONTRATO.Width = 80
        '
        'DS_PENDENCIA_FINANCEIRA_ORIGEM
        '
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM.DataPropertyName = "ORIGEM"
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM.HeaderText = "Origem"
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM.Name = "DS_PENDENCIA_FINANCEIRA_ORIGEM"
        Me.DS_PENDENCIA_FINANCEIRA_ORIGEM.Width = 70
        '
        'DS_PENDENCIA_FINANCEIRA_SIGLA
        '
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA.DataPropertyName = "SIGLA"
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA.HeaderText = "Sigla"
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA.Name = "DS_PENDENCIA_FINANCEIRA_SIGLA"
        Me.DS_PENDENCIA_FINANCEIRA_SIGLA.Width = 40
        '
        'DS_PENDENCIAS_BACEN_ITEM
        '
        Me.DS_PENDENCIAS_BACEN_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_ITEM.DataPropertyName = "ITEM"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_BACEN_ITEM.DefaultCellStyle = DataGridViewCellStyle12
        Me.DS_PENDENCIAS_BACEN_ITEM.HeaderText = "Item"
        Me.DS_PENDENCIAS_BACEN_ITEM.Name = "DS_PENDENCIAS_BACEN_ITEM"
        Me.DS_PENDENCIAS_BACEN_ITEM.Visible = False
        Me.DS_PENDENCIAS_BACEN_ITEM.Width = 40
        '
        'DS_PENDENCIAS_BACEN_DT_CONSULTA
        '
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA.DataPropertyName = "DT_CONSULTA"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA.DefaultCellStyle = DataGridViewCellStyle13
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA.HeaderText = "Dt. Consulta"
        Me.DS_PENDENCIAS_BACEN_DT_CONSULTA.Name = "DS_PENDENCIAS_BACEN_DT_CONSULTA"
        '
        'DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO
        '
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO.DataPropertyName = "TOTALCHEQUESSEMFUNDO"
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO.HeaderText = "Total Cheque sem Fundo"
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO.Name = "DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO"
        Me.DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO.Width = 200
        '
        'DS_PENDENCIAS_BACEN_NUMERO_AGENCIA
        '
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA.DataPropertyName = "NUMEROAGENCIA"
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA.HeaderText = "Agência"
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA.Name = "DS_PENDENCIAS_BACEN_NUMERO_AGENCIA"
        Me.DS_PENDENCIAS_BACEN_NUMERO_AGENCIA.Width = 60
        '
        'DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA
        '
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA.DataPropertyName = "DATAOCORRENCIAANTIGA"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA.HeaderText = "Dt. Ocorrência Antiga"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA.Name = "DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA.Width = 200
        '
        'DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE
        '
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE.DataPropertyName = "DATAOCORRENCIARECENTE"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE.HeaderText = "Dt. Ocorrência Recente"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE.Name = "DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE"
        Me.DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE.Width = 200
        '
        'DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO
        '
        Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO.DataPropertyName = "NOMEFANTASIABANCO"
        Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO.HeaderText = "Banco"
        Me.DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO.Name = "DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO"
        '
        'DS_PENDENCIAS_ALERTA_ITEM
        '
        Me.DS_PENDENCIAS_ALERTA_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_ALERTA_ITEM.DataPropertyName = "ITEM"
        Me.DS_PENDENCIAS_ALERTA_ITEM.HeaderText = "Item"
        Me.DS_PENDENCIAS_ALERTA_ITEM.Name = "DS_PENDENCIAS_ALERTA_ITEM"
        Me.DS_PENDENCIAS_ALERTA_ITEM.Visible = False
        Me.DS_PENDENCIAS_ALERTA_ITEM.Width = 50
        '
        'DS_PENDENCIAS_ALERTA_DT_CONSULTA
        '
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA.DataPropertyName = "DT_CONSULTA"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA.DefaultCellStyle = DataGridViewCellStyle14
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA.HeaderText = "Dt. Consulta"
        Me.DS_PENDENCIAS_ALERTA_DT_CONSULTA.Name = "DS_PENDENCIAS_ALERTA_DT_CONSULTA"
        '
        'DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS
        '
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS.DataPropertyName = "TOTALMENSAGENS"
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS.HeaderText = "Total Mensagem"
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS.Name = "DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS"
        Me.DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS.Width = 200
        '
        'DS_PENDENCIAS_ALERTA_MENSAGEM
        '
        Me.DS_PENDENCIAS_ALERTA_MENSAGEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_PENDENCIAS_ALERTA_MENSAGEM.DataPropertyName = "MENSAGEM"
        Me.DS_PENDENCIAS_ALERTA_MENSAGEM.HeaderText = "Mensagem"
        Me.DS_PENDENCIAS_ALERTA_MENSAGEM.Name = "DS_PENDENCIAS_ALERTA_MENSAGEM"
        '
        'DS_PENDENCIAS_ALERTA_DDD
        '
        Me.DS_PENDENCIAS_ALERTA_DDD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_ALERTA_DDD.DataPropertyName = "DDD1"
        Me.DS_PENDENCIAS_ALERTA_DDD.HeaderText = "DDD"
        Me.DS_PENDENCIAS_ALERTA_DDD.Name = "DS_PENDENCIAS_ALERTA_DDD"
        Me.DS_PENDENCIAS_ALERTA_DDD.Width = 60
        '
        'DS_PENDENCIAS_ALERTA_FONE
        '
        Me.DS_PENDENCIAS_ALERTA_FONE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_PENDENCIAS_ALERTA_FONE.DataPropertyName = "FONE1"
        Me.DS_PENDENCIAS_ALERTA_FONE.HeaderText = "Fone"
        Me.DS_PENDENCIAS_ALERTA_FONE.Name = "DS_PENDENCIAS_ALERTA_FONE"
        Me.DS_PENDENCIAS_ALERTA_FONE.Width = 150
        '
        'frm_Consulta_Pendencias_Serasa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(999, 465)
        Me.Controls.Add(Me.pnl_Titulos)
        Me.Controls.Add(Me.gb_Filtro)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Consulta_Pendencias_Serasa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "3"
        Me.Text = "Consulta Pendências Serasa"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.gb_Filtro.ResumeLayout(False)
        Me.gb_Filtro.PerformLayout()
        Me.pnl_Titulos.ResumeLayout(False)
        Me.tab_Titulos.ResumeLayout(False)
        Me.tab_Pendencias_Financeiras.ResumeLayout(False)
        CType(Me.dgv_Pendencias_Financeiras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Pendecias_Varejo.ResumeLayout(False)
        CType(Me.dgv_Pendencias_Varejo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Pendencias_Bacen.ResumeLayout(False)
        CType(Me.dgv_Pendencias_Bacen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Alertas.ResumeLayout(False)
        CType(Me.dgv_Pendencias_Alertas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BindingNavigatorCountItem As ToolStripLabel
    Friend WithEvents BindingNavigatorMoveFirstItem As ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As ToolStripSeparator
    Friend WithEvents nav_Bar As BindingNavigator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Pesquisar As ToolStripButton
    Friend WithEvents btn_Limpar As ToolStripButton
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    Friend WithEvents separador4 As ToolStripSeparator
    Friend WithEvents gb_Filtro As GroupBox
    Friend WithEvents pnl_Titulos As Panel
    Friend WithEvents tab_Pendencias_Financeiras As TabPage
    Friend WithEvents tab_Titulos As TabControl
    Friend WithEvents dgv_Pendencias_Financeiras As DataGridView
    Friend WithEvents lbl_Entidade As Label
    Friend WithEvents btn_Entidade As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txt_Entidade As TextBox
    Friend WithEvents lbl_NrCPFCNPJ As Label
    Friend WithEvents separador1 As ToolStripSeparator
    Friend WithEvents tab_Pendecias_Varejo As TabPage
    Friend WithEvents tab_Pendencias_Bacen As TabPage
    Friend WithEvents tab_Alertas As TabPage
    Friend WithEvents dgv_Pendencias_Varejo As DataGridView
    Friend WithEvents dgv_Pendencias_Bacen As DataGridView
    Friend WithEvents dgv_Pendencias_Alertas As DataGridView
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_DT_CONSULTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_DATA_OCORRENCIA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_MODALIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_AVALISTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_VALOR As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_CONTRATO As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_ORIGEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIA_FINANCEIRA_SIGLA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_DT_CONSULTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_TOTAL_NUMEROAGENCIA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_ORIGEMOCORRENCIA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_SIGLA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_VAREJO_NUMEROLOJAFILIAL As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_DT_CONSULTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_TOTAL_CHEQUES_SEM_FUNDO As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_NUMERO_AGENCIA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_ANTIGA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_DATA_OCORRENCIA_RECENTE As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_BACEN_DATA_NOME_FANTASIA_BANCO As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_DT_CONSULTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_TOTAL_MENSAGENS As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_MENSAGEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_DDD As DataGridViewTextBoxColumn
    Friend WithEvents DS_PENDENCIAS_ALERTA_FONE As DataGridViewTextBoxColumn
End Class
