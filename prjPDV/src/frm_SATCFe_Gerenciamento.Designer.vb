<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_SATCFe_Gerenciamento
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_SATCFe_Gerenciamento))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.x_Autorizadas = New System.Windows.Forms.RadioButton()
        Me.x_Pendentes = New System.Windows.Forms.RadioButton()
        Me.nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
        Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
        Me.btnTransmitirTodas = New System.Windows.Forms.ToolStripButton()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.lbl_Tipo_CFeSAT = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_Tipo_CFeSAT = New System.Windows.Forms.Button()
        Me.txt_Tipo_CFeSAT = New System.Windows.Forms.TextBox()
        Me.x_Canceladas = New System.Windows.Forms.RadioButton()
        Me.x_Rejeitada = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.Menu_Cancela = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_CancelarLancamentoSelecionado = New System.Windows.Forms.ToolStripMenuItem()
        Me.X_GERAR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CD_PDV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CUPOM_FISCAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_STATUS_NFE_RETORNO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_STATUS_NFE_RETORNO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_TIPO_NFE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CHAVE_NFE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_CUPOM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_TRANSMITIR = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.X_CONSULTA = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.X_CANCELAR = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.X_EXCLUIR = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.BTN_XML = New System.Windows.Forms.DataGridViewImageColumn()
        Me.NR_TIPO_NFE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Menu_Cancela.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(207, 38)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Inicial.TabIndex = 2
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(317, 38)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Final.TabIndex = 3
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(299, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "à"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(91, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 13)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "Número Documento"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(295, 66)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 8
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(267, 61)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade.TabIndex = 5
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(143, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 100
        Me.Label7.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(207, 62)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 4
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(207, 14)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(317, 14)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(106, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(86, 13)
        Me.Label14.TabIndex = 104
        Me.Label14.Text = "Data de Emissão"
        '
        'x_Autorizadas
        '
        Me.x_Autorizadas.AutoSize = True
        Me.x_Autorizadas.Location = New System.Drawing.Point(207, 112)
        Me.x_Autorizadas.Name = "x_Autorizadas"
        Me.x_Autorizadas.Size = New System.Drawing.Size(82, 17)
        Me.x_Autorizadas.TabIndex = 8
        Me.x_Autorizadas.Text = "Autorizadas"
        Me.x_Autorizadas.UseVisualStyleBackColor = True
        '
        'x_Pendentes
        '
        Me.x_Pendentes.AutoSize = True
        Me.x_Pendentes.Location = New System.Drawing.Point(404, 112)
        Me.x_Pendentes.Name = "x_Pendentes"
        Me.x_Pendentes.Size = New System.Drawing.Size(76, 17)
        Me.x_Pendentes.TabIndex = 10
        Me.x_Pendentes.Text = "Pendentes"
        Me.x_Pendentes.UseVisualStyleBackColor = True
        '
        'nav_Bar
        '
        Me.nav_Bar.AddNewItem = Nothing
        Me.nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.nav_Bar.CountItem = Me.ToolStripLabel1
        Me.nav_Bar.DeleteItem = Nothing
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Pesquisar, Me.btn_Executar, Me.ToolStripSeparator5, Me.btn_Imprimir, Me.btn_Ajuda, Me.btn_Informacao, Me.ToolStripSeparator4, Me.btn_Sair, Me.separador1, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripSeparator3, Me.ProgressBar, Me.btn_Nenhum, Me.btn_Todos, Me.btnTransmitirTodas})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton3
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton6
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton5
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton4
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(1028, 25)
        Me.nav_Bar.TabIndex = 0
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripLabel1.Text = "of {0}"
        Me.ToolStripLabel1.ToolTipText = "Total number de items"
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.ToolTipText = "Ajuda"
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Executar.ToolTipText = "Pesquisa"
        Me.btn_Executar.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Imprimir.Text = "Imprimir Romaneio"
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.ToolTipText = "Limpar Campos"
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.ToolTipText = "Gerar Arquivo Remessa dos Titulos Selecionados"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Move first"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Move previous"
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
        Me.ToolStripTextBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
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
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Move next"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "Move last"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(250, 22)
        Me.ProgressBar.Visible = False
        '
        'btn_Nenhum
        '
        Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
        Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nenhum.Name = "btn_Nenhum"
        Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nenhum.ToolTipText = "Desmarcar Todos os Lançamentos"
        Me.btn_Nenhum.Visible = False
        '
        'btn_Todos
        '
        Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
        Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Todos.Name = "btn_Todos"
        Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Todos.ToolTipText = "Selecionar Todos os Lançamentos"
        Me.btn_Todos.Visible = False
        '
        'btnTransmitirTodas
        '
        Me.btnTransmitirTodas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTransmitirTodas.Image = CType(resources.GetObject("btnTransmitirTodas.Image"), System.Drawing.Image)
        Me.btnTransmitirTodas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTransmitirTodas.Name = "btnTransmitirTodas"
        Me.btnTransmitirTodas.Size = New System.Drawing.Size(23, 22)
        Me.btnTransmitirTodas.ToolTipText = "Transmitir Todas"
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.lbl_Tipo_CFeSAT)
        Me.pnl_Principal.Controls.Add(Me.Label3)
        Me.pnl_Principal.Controls.Add(Me.btn_Tipo_CFeSAT)
        Me.pnl_Principal.Controls.Add(Me.txt_Tipo_CFeSAT)
        Me.pnl_Principal.Controls.Add(Me.x_Canceladas)
        Me.pnl_Principal.Controls.Add(Me.x_Rejeitada)
        Me.pnl_Principal.Controls.Add(Me.Label8)
        Me.pnl_Principal.Controls.Add(Me.txt_DtInicial)
        Me.pnl_Principal.Controls.Add(Me.Label2)
        Me.pnl_Principal.Controls.Add(Me.txt_NrDocumento_Final)
        Me.pnl_Principal.Controls.Add(Me.x_Autorizadas)
        Me.pnl_Principal.Controls.Add(Me.Label6)
        Me.pnl_Principal.Controls.Add(Me.x_Pendentes)
        Me.pnl_Principal.Controls.Add(Me.txt_DtFinal)
        Me.pnl_Principal.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.pnl_Principal.Controls.Add(Me.lbl_Entidade)
        Me.pnl_Principal.Controls.Add(Me.Label7)
        Me.pnl_Principal.Controls.Add(Me.btn_Entidade)
        Me.pnl_Principal.Controls.Add(Me.txt_Entidade)
        Me.pnl_Principal.Controls.Add(Me.Label14)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1028, 136)
        Me.pnl_Principal.TabIndex = 1
        '
        'lbl_Tipo_CFeSAT
        '
        Me.lbl_Tipo_CFeSAT.AutoSize = True
        Me.lbl_Tipo_CFeSAT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_CFeSAT.Location = New System.Drawing.Point(295, 90)
        Me.lbl_Tipo_CFeSAT.Name = "lbl_Tipo_CFeSAT"
        Me.lbl_Tipo_CFeSAT.Size = New System.Drawing.Size(82, 13)
        Me.lbl_Tipo_CFeSAT.TabIndex = 109
        Me.lbl_Tipo_CFeSAT.Text = "TIPO CFe SAT"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(117, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = "Tipo CF-e SAT"
        '
        'btn_Tipo_CFeSAT
        '
        Me.btn_Tipo_CFeSAT.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_CFeSAT.Location = New System.Drawing.Point(267, 85)
        Me.btn_Tipo_CFeSAT.Name = "btn_Tipo_CFeSAT"
        Me.btn_Tipo_CFeSAT.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_CFeSAT.TabIndex = 7
        Me.btn_Tipo_CFeSAT.Text = "..."
        Me.btn_Tipo_CFeSAT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_CFeSAT.UseVisualStyleBackColor = True
        '
        'txt_Tipo_CFeSAT
        '
        Me.txt_Tipo_CFeSAT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_CFeSAT.Location = New System.Drawing.Point(207, 86)
        Me.txt_Tipo_CFeSAT.Name = "txt_Tipo_CFeSAT"
        Me.txt_Tipo_CFeSAT.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_CFeSAT.TabIndex = 6
        Me.txt_Tipo_CFeSAT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'x_Canceladas
        '
        Me.x_Canceladas.AutoSize = True
        Me.x_Canceladas.Location = New System.Drawing.Point(305, 112)
        Me.x_Canceladas.Name = "x_Canceladas"
        Me.x_Canceladas.Size = New System.Drawing.Size(80, 17)
        Me.x_Canceladas.TabIndex = 9
        Me.x_Canceladas.Text = "Canceladas"
        Me.x_Canceladas.UseVisualStyleBackColor = True
        '
        'x_Rejeitada
        '
        Me.x_Rejeitada.AutoSize = True
        Me.x_Rejeitada.Location = New System.Drawing.Point(496, 112)
        Me.x_Rejeitada.Name = "x_Rejeitada"
        Me.x_Rejeitada.Size = New System.Drawing.Size(76, 17)
        Me.x_Rejeitada.TabIndex = 11
        Me.x_Rejeitada.Text = "Rejeitadas"
        Me.x_Rejeitada.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(299, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(13, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "à"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AllowUserToOrderColumns = True
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.X_GERAR, Me.CD_PDV, Me.CD_FILIAL, Me.NR_CUPOM_FISCAL, Me.DT_LANCAMENTO, Me.CD_CLIENTE, Me.DS_CLIENTE, Me.CD_STATUS, Me.DS_STATUS, Me.CD_STATUS_NFE_RETORNO, Me.DS_STATUS_NFE_RETORNO, Me.DS_TIPO_NFE, Me.NR_CHAVE_NFE, Me.VL_TOTAL_CUPOM, Me.X_TRANSMITIR, Me.X_CONSULTA, Me.X_CANCELAR, Me.X_EXCLUIR, Me.BTN_XML, Me.NR_TIPO_NFE})
        Me.dgv_Pesquisa.ContextMenuStrip = Me.Menu_Cancela
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 161)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1028, 454)
        Me.dgv_Pesquisa.TabIndex = 2
        '
        'Menu_Cancela
        '
        Me.Menu_Cancela.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_CancelarLancamentoSelecionado})
        Me.Menu_Cancela.Name = "Menu_Agenda"
        Me.Menu_Cancela.Size = New System.Drawing.Size(257, 26)
        '
        'mnu_CancelarLancamentoSelecionado
        '
        Me.mnu_CancelarLancamentoSelecionado.Name = "mnu_CancelarLancamentoSelecionado"
        Me.mnu_CancelarLancamentoSelecionado.Size = New System.Drawing.Size(256, 22)
        Me.mnu_CancelarLancamentoSelecionado.Text = "Cancelar Lançamento Selecionado"
        '
        'X_GERAR
        '
        Me.X_GERAR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_GERAR.DataPropertyName = "X_GERAR"
        Me.X_GERAR.HeaderText = "Gerar"
        Me.X_GERAR.Name = "X_GERAR"
        Me.X_GERAR.Visible = False
        Me.X_GERAR.Width = 50
        '
        'CD_PDV
        '
        Me.CD_PDV.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PDV.DataPropertyName = "CD_PDV"
        Me.CD_PDV.HeaderText = "Cód."
        Me.CD_PDV.Name = "CD_PDV"
        Me.CD_PDV.ReadOnly = True
        Me.CD_PDV.Width = 75
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL.DefaultCellStyle = DataGridViewCellStyle5
        Me.CD_FILIAL.HeaderText = "Filial"
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.ReadOnly = True
        Me.CD_FILIAL.Width = 35
        '
        'NR_CUPOM_FISCAL
        '
        Me.NR_CUPOM_FISCAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CUPOM_FISCAL.DataPropertyName = "NR_CUPOM_FISCAL"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_CUPOM_FISCAL.DefaultCellStyle = DataGridViewCellStyle6
        Me.NR_CUPOM_FISCAL.HeaderText = "Documento"
        Me.NR_CUPOM_FISCAL.Name = "NR_CUPOM_FISCAL"
        Me.NR_CUPOM_FISCAL.ReadOnly = True
        Me.NR_CUPOM_FISCAL.Width = 70
        '
        'DT_LANCAMENTO
        '
        Me.DT_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_LANCAMENTO.DataPropertyName = "DT_LANCAMENTO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_LANCAMENTO.DefaultCellStyle = DataGridViewCellStyle7
        Me.DT_LANCAMENTO.HeaderText = "Emissão"
        Me.DT_LANCAMENTO.Name = "DT_LANCAMENTO"
        Me.DT_LANCAMENTO.ReadOnly = True
        Me.DT_LANCAMENTO.Width = 65
        '
        'CD_CLIENTE
        '
        Me.CD_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CLIENTE.DataPropertyName = "CD_CLIENTE"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CLIENTE.DefaultCellStyle = DataGridViewCellStyle8
        Me.CD_CLIENTE.HeaderText = "Cód."
        Me.CD_CLIENTE.Name = "CD_CLIENTE"
        Me.CD_CLIENTE.Width = 60
        '
        'DS_CLIENTE
        '
        Me.DS_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CLIENTE.DataPropertyName = "DS_CLIENTE"
        Me.DS_CLIENTE.HeaderText = "Cliente"
        Me.DS_CLIENTE.Name = "DS_CLIENTE"
        Me.DS_CLIENTE.ReadOnly = True
        '
        'CD_STATUS
        '
        Me.CD_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS.DataPropertyName = "CD_STATUS"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS.DefaultCellStyle = DataGridViewCellStyle9
        Me.CD_STATUS.HeaderText = "Status PDV"
        Me.CD_STATUS.Name = "CD_STATUS"
        Me.CD_STATUS.Width = 75
        '
        'DS_STATUS
        '
        Me.DS_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_STATUS.DataPropertyName = "DS_STATUS"
        Me.DS_STATUS.HeaderText = "Status"
        Me.DS_STATUS.Name = "DS_STATUS"
        Me.DS_STATUS.ReadOnly = True
        Me.DS_STATUS.Width = 110
        '
        'CD_STATUS_NFE_RETORNO
        '
        Me.CD_STATUS_NFE_RETORNO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_STATUS_NFE_RETORNO.DataPropertyName = "CD_STATUS_NFE_RETORNO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_STATUS_NFE_RETORNO.DefaultCellStyle = DataGridViewCellStyle10
        Me.CD_STATUS_NFE_RETORNO.HeaderText = "ST"
        Me.CD_STATUS_NFE_RETORNO.Name = "CD_STATUS_NFE_RETORNO"
        Me.CD_STATUS_NFE_RETORNO.ReadOnly = True
        Me.CD_STATUS_NFE_RETORNO.Width = 30
        '
        'DS_STATUS_NFE_RETORNO
        '
        Me.DS_STATUS_NFE_RETORNO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_STATUS_NFE_RETORNO.DataPropertyName = "DS_STATUS_NFE_RETORNO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_STATUS_NFE_RETORNO.DefaultCellStyle = DataGridViewCellStyle11
        Me.DS_STATUS_NFE_RETORNO.HeaderText = "Status CF-e"
        Me.DS_STATUS_NFE_RETORNO.Name = "DS_STATUS_NFE_RETORNO"
        Me.DS_STATUS_NFE_RETORNO.ReadOnly = True
        Me.DS_STATUS_NFE_RETORNO.Width = 200
        '
        'DS_TIPO_NFE
        '
        Me.DS_TIPO_NFE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_TIPO_NFE.DataPropertyName = "DS_TIPO_NFE"
        Me.DS_TIPO_NFE.HeaderText = "Tipo CF-e"
        Me.DS_TIPO_NFE.Name = "DS_TIPO_NFE"
        Me.DS_TIPO_NFE.Width = 90
        '
        'NR_CHAVE_NFE
        '
        Me.NR_CHAVE_NFE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CHAVE_NFE.DataPropertyName = "NR_CHAVE_NFE"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_CHAVE_NFE.DefaultCellStyle = DataGridViewCellStyle12
        Me.NR_CHAVE_NFE.HeaderText = "Chave CF-e"
        Me.NR_CHAVE_NFE.Name = "NR_CHAVE_NFE"
        Me.NR_CHAVE_NFE.ReadOnly = True
        Me.NR_CHAVE_NFE.Width = 250
        '
        'VL_TOTAL_CUPOM
        '
        Me.VL_TOTAL_CUPOM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_CUPOM.DataPropertyName = "VL_TOTAL_CUPOM"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_CUPOM.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_TOTAL_CUPOM.HeaderText = "Vl. Total Nota"
        Me.VL_TOTAL_CUPOM.Name = "VL_TOTAL_CUPOM"
        Me.VL_TOTAL_CUPOM.ReadOnly = True
        '
        'X_TRANSMITIR
        '
        Me.X_TRANSMITIR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_TRANSMITIR.DataPropertyName = "X_TRANSMITIR"
        Me.X_TRANSMITIR.HeaderText = "Transmitir"
        Me.X_TRANSMITIR.Name = "X_TRANSMITIR"
        Me.X_TRANSMITIR.Width = 60
        '
        'X_CONSULTA
        '
        Me.X_CONSULTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_CONSULTA.DataPropertyName = "X_CONSULTA"
        Me.X_CONSULTA.HeaderText = "Consultar"
        Me.X_CONSULTA.Name = "X_CONSULTA"
        Me.X_CONSULTA.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.X_CONSULTA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.X_CONSULTA.Visible = False
        Me.X_CONSULTA.Width = 60
        '
        'X_CANCELAR
        '
        Me.X_CANCELAR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_CANCELAR.DataPropertyName = "X_CANCELAR"
        Me.X_CANCELAR.HeaderText = "Cancelar"
        Me.X_CANCELAR.Name = "X_CANCELAR"
        Me.X_CANCELAR.Width = 60
        '
        'X_EXCLUIR
        '
        Me.X_EXCLUIR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_EXCLUIR.DataPropertyName = "X_EXCLUIR"
        Me.X_EXCLUIR.HeaderText = "Excluir"
        Me.X_EXCLUIR.Name = "X_EXCLUIR"
        Me.X_EXCLUIR.Text = "Excluir"
        Me.X_EXCLUIR.Width = 60
        '
        'BTN_XML
        '
        Me.BTN_XML.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.BTN_XML.DataPropertyName = "BTN_XML"
        Me.BTN_XML.HeaderText = ""
        Me.BTN_XML.Name = "BTN_XML"
        Me.BTN_XML.Width = 30
        '
        'NR_TIPO_NFE
        '
        Me.NR_TIPO_NFE.DataPropertyName = "NR_TIPO_NFE"
        Me.NR_TIPO_NFE.HeaderText = "NR_TIPO_NFE"
        Me.NR_TIPO_NFE.Name = "NR_TIPO_NFE"
        Me.NR_TIPO_NFE.Visible = False
        Me.NR_TIPO_NFE.Width = 101
        '
        'frm_SATCFe_Gerenciamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 615)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_SATCFe_Gerenciamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "7"
        Me.Text = "Gerenciamento de CF-e SAT"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Menu_Cancela.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents x_Autorizadas As System.Windows.Forms.RadioButton
    Friend WithEvents x_Pendentes As System.Windows.Forms.RadioButton
    Friend WithEvents nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Informacao As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btn_Nenhum As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Todos As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents x_Rejeitada As System.Windows.Forms.RadioButton
    Friend WithEvents x_Canceladas As System.Windows.Forms.RadioButton
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_Tipo_CFeSAT As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn_Tipo_CFeSAT As System.Windows.Forms.Button
    Friend WithEvents txt_Tipo_CFeSAT As System.Windows.Forms.TextBox
    Friend WithEvents Menu_Cancela As ContextMenuStrip
    Friend WithEvents mnu_CancelarLancamentoSelecionado As ToolStripMenuItem
    Friend WithEvents btnTransmitirTodas As ToolStripButton
    Friend WithEvents X_GERAR As DataGridViewCheckBoxColumn
    Friend WithEvents CD_PDV As DataGridViewTextBoxColumn
    Friend WithEvents CD_FILIAL As DataGridViewTextBoxColumn
    Friend WithEvents NR_CUPOM_FISCAL As DataGridViewTextBoxColumn
    Friend WithEvents DT_LANCAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_CLIENTE As DataGridViewTextBoxColumn
    Friend WithEvents DS_CLIENTE As DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS As DataGridViewTextBoxColumn
    Friend WithEvents DS_STATUS As DataGridViewTextBoxColumn
    Friend WithEvents CD_STATUS_NFE_RETORNO As DataGridViewTextBoxColumn
    Friend WithEvents DS_STATUS_NFE_RETORNO As DataGridViewTextBoxColumn
    Friend WithEvents DS_TIPO_NFE As DataGridViewTextBoxColumn
    Friend WithEvents NR_CHAVE_NFE As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_CUPOM As DataGridViewTextBoxColumn
    Friend WithEvents X_TRANSMITIR As DataGridViewButtonColumn
    Friend WithEvents X_CONSULTA As DataGridViewButtonColumn
    Friend WithEvents X_CANCELAR As DataGridViewButtonColumn
    Friend WithEvents X_EXCLUIR As DataGridViewButtonColumn
    Friend WithEvents BTN_XML As DataGridViewImageColumn
    Friend WithEvents NR_TIPO_NFE As DataGridViewTextBoxColumn
End Class
