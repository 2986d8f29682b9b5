Partial Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Financeiro_Baixa_Titulos))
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
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.btn_Baixar = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Abrir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Abrir_LancamentoSelecionado = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_brirCadastroDaEntidadeSelecionada = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_AbrirHistoricoResumidoDaEntidadeSelecionada = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbrirNotaFiscal_VendaSelecionada = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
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
        Me.btn_Todos = New System.Windows.Forms.ToolStripButton()
        Me.btn_Nenhum = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar_Cheques = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar_Cheques_Unico = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Baixa_Coletiva = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_GeraCR_Agrupado = New System.Windows.Forms.ToolStripButton()
        Me.btn_GeraCP_Agrupado = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Imprimir_Recibos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Imprimir_Espelho = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_SituacaoTitulos = New System.Windows.Forms.ToolStripButton()
        Me.gb_Filtro = New System.Windows.Forms.GroupBox()
        Me.txt_Cod_Barras_Carne = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_PrMulta_Mensal = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txt_NrDias_Tolerancia = New System.Windows.Forms.TextBox()
        Me.txt_PrJuros_Mensal = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txt_DtBase_Juros = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt_DtEmissao_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_DtEmissao_Final = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lab_Situacao = New System.Windows.Forms.Label()
        Me.cmb_Situacao_Filtro = New System.Windows.Forms.ComboBox()
        Me.gb_Situacao_Titulo = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmb_Situacao = New System.Windows.Forms.ComboBox()
        Me.btn_Atualiza_Situacao_Titulo = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_FrPagto = New System.Windows.Forms.TextBox()
        Me.btn_FrPagto = New System.Windows.Forms.Button()
        Me.lbl_FrPagto = New System.Windows.Forms.Label()
        Me.lbl_Grupo = New System.Windows.Forms.Label()
        Me.btn_Grupo = New System.Windows.Forms.Button()
        Me.lab_Grupo = New System.Windows.Forms.Label()
        Me.txt_Grupo = New System.Windows.Forms.TextBox()
        Me.gb_BaixaColetiva = New System.Windows.Forms.GroupBox()
        Me.lblFormaPagamento = New System.Windows.Forms.Label()
        Me.btnFormaPagamento = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtFormaPagamento = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.txt_NrCheque = New System.Windows.Forms.TextBox()
        Me.btn_Executa_Baixa = New System.Windows.Forms.Button()
        Me.btn_Cancelar_Baixa = New System.Windows.Forms.Button()
        Me.lbl_Moeda = New System.Windows.Forms.Label()
        Me.btn_Moeda = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_Moeda = New System.Windows.Forms.TextBox()
        Me.txt_DtRecebimento = New System.Windows.Forms.TextBox()
        Me.lab_DtColetiva = New System.Windows.Forms.Label()
        Me.lbl_Historico = New System.Windows.Forms.Label()
        Me.btn_Historico = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Historico = New System.Windows.Forms.TextBox()
        Me.lbl_Conta_Corrente_Baixa = New System.Windows.Forms.Label()
        Me.btn_Conta_Corrente_Baixa = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Conta_Corrente_Baixa = New System.Windows.Forms.TextBox()
        Me.grb_Visualizar = New System.Windows.Forms.GroupBox()
        Me.X_EmAberto = New System.Windows.Forms.RadioButton()
        Me.X_Todos = New System.Windows.Forms.RadioButton()
        Me.X_Baixados = New System.Windows.Forms.RadioButton()
        Me.X_Vencidos = New System.Windows.Forms.RadioButton()
        Me.X_AVencer = New System.Windows.Forms.RadioButton()
        Me.lbl_Conta_Corrente = New System.Windows.Forms.Label()
        Me.btn_Conta_Corrente = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_Conta_Corrente = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ed_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_Empresa = New System.Windows.Forms.TextBox()
        Me.txt_VlInicial = New System.Windows.Forms.TextBox()
        Me.txt_VlFinal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pnl_Titulos = New System.Windows.Forms.Panel()
        Me.tab_Titulos = New System.Windows.Forms.TabControl()
        Me.tab_Contas_AReceber = New System.Windows.Forms.TabPage()
        Me.dgv_Contas_AReceber = New DataHelper.DataGridViewSummary.DataGridViewSummary()
        Me.X_BAIXAR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CD_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_EMPRESA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ABREVIACAO_CARTEIRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_FORMA_PAGAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_PORTADOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ESPECIE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_VENCIMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_ATRASO_CR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_PARCELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PARCELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PARCELAS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DOCUMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLIENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SITUACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_RECEBIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_JURO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_PAGAMENTO_CR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_SALDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_JUROS_MENSAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_MULTA_MENSAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_SALDO_JUROS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_MOVIMENTA_LIMITE_CREDITO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_NOTA_FATURAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID_BAIXA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Menu_Agenda = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_AnotacoesNaAgenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_NovaAnotacaoNaAgenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnl_Valores = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lbl_VlSaldo_Total_Selecionado = New System.Windows.Forms.Label()
        Me.lbl_VlJuros_Selecionado = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lbl_VlSaldo_Selecionado = New System.Windows.Forms.Label()
        Me.lbl_VlMulta_Selecionado = New System.Windows.Forms.Label()
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nav_Bar.SuspendLayout()
        Me.gb_Filtro.SuspendLayout()
        Me.gb_Situacao_Titulo.SuspendLayout()
        Me.gb_BaixaColetiva.SuspendLayout()
        Me.grb_Visualizar.SuspendLayout()
        Me.pnl_Titulos.SuspendLayout()
        Me.tab_Titulos.SuspendLayout()
        Me.tab_Contas_AReceber.SuspendLayout()
        CType(Me.dgv_Contas_AReceber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Menu_Agenda.SuspendLayout()
        Me.pnl_Valores.SuspendLayout()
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
        Me.nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Pesquisar, Me.btn_Limpar, Me.btn_Baixar, Me.separador1, Me.btn_Abrir, Me.ToolStripSeparator6, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator3, Me.btn_Sair, Me.separador4, Me.btn_Todos, Me.btn_Nenhum, Me.btn_Gerar_Cheques, Me.btn_Gerar_Cheques_Unico, Me.ToolStripSeparator4, Me.btn_Baixa_Coletiva, Me.ToolStripSeparator5, Me.btn_GeraCR_Agrupado, Me.btn_GeraCP_Agrupado, Me.ToolStripSeparator7, Me.btn_Imprimir, Me.btn_SituacaoTitulos})
        Me.nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.nav_Bar.MoveFirstItem = Me.ToolStripButton1
        Me.nav_Bar.MoveLastItem = Me.ToolStripButton4
        Me.nav_Bar.MoveNextItem = Me.ToolStripButton3
        Me.nav_Bar.MovePreviousItem = Me.ToolStripButton2
        Me.nav_Bar.Name = "nav_Bar"
        Me.nav_Bar.PositionItem = Me.ToolStripTextBox1
        Me.nav_Bar.Size = New System.Drawing.Size(1075, 25)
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
        'btn_Baixar
        '
        Me.btn_Baixar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Baixar.Image = CType(resources.GetObject("btn_Baixar.Image"), System.Drawing.Image)
        Me.btn_Baixar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Baixar.Name = "btn_Baixar"
        Me.btn_Baixar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Baixar.ToolTipText = "Baixar Título"
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Abrir
        '
        Me.btn_Abrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Abrir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Abrir_LancamentoSelecionado, Me.btn_brirCadastroDaEntidadeSelecionada, Me.btn_AbrirHistoricoResumidoDaEntidadeSelecionada, Me.AbrirNotaFiscal_VendaSelecionada})
        Me.btn_Abrir.Image = CType(resources.GetObject("btn_Abrir.Image"), System.Drawing.Image)
        Me.btn_Abrir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Abrir.Name = "btn_Abrir"
        Me.btn_Abrir.Size = New System.Drawing.Size(29, 22)
        Me.btn_Abrir.ToolTipText = "Abrir Lançamento"
        '
        'btn_Abrir_LancamentoSelecionado
        '
        Me.btn_Abrir_LancamentoSelecionado.Name = "btn_Abrir_LancamentoSelecionado"
        Me.btn_Abrir_LancamentoSelecionado.Size = New System.Drawing.Size(338, 22)
        Me.btn_Abrir_LancamentoSelecionado.Text = "Abrir Lançamento Selecionado"
        '
        'btn_brirCadastroDaEntidadeSelecionada
        '
        Me.btn_brirCadastroDaEntidadeSelecionada.Name = "btn_brirCadastroDaEntidadeSelecionada"
        Me.btn_brirCadastroDaEntidadeSelecionada.Size = New System.Drawing.Size(338, 22)
        Me.btn_brirCadastroDaEntidadeSelecionada.Text = "Abrir Cadastro da Entidade Selecionada"
        '
        'btn_AbrirHistoricoResumidoDaEntidadeSelecionada
        '
        Me.btn_AbrirHistoricoResumidoDaEntidadeSelecionada.Name = "btn_AbrirHistoricoResumidoDaEntidadeSelecionada"
        Me.btn_AbrirHistoricoResumidoDaEntidadeSelecionada.Size = New System.Drawing.Size(338, 22)
        Me.btn_AbrirHistoricoResumidoDaEntidadeSelecionada.Text = "Abrir Histórico Resumido da Entidade Selecionada"
        '
        'AbrirNotaFiscal_VendaSelecionada
        '
        Me.AbrirNotaFiscal_VendaSelecionada.Name = "AbrirNotaFiscal_VendaSelecionada"
        Me.AbrirNotaFiscal_VendaSelecionada.Size = New System.Drawing.Size(338, 22)
        Me.AbrirNotaFiscal_VendaSelecionada.Text = "Abrir Nota Fiscal"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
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
        'btn_Todos
        '
        Me.btn_Todos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Todos.Image = CType(resources.GetObject("btn_Todos.Image"), System.Drawing.Image)
        Me.btn_Todos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Todos.Name = "btn_Todos"
        Me.btn_Todos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Todos.ToolTipText = "Selecionar Todos os Titulos"
        '
        'btn_Nenhum
        '
        Me.btn_Nenhum.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nenhum.Image = CType(resources.GetObject("btn_Nenhum.Image"), System.Drawing.Image)
        Me.btn_Nenhum.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nenhum.Name = "btn_Nenhum"
        Me.btn_Nenhum.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nenhum.ToolTipText = "Desmarcar Todos os Títulos"
        '
        'btn_Gerar_Cheques
        '
        Me.btn_Gerar_Cheques.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Cheques.Enabled = False
        Me.btn_Gerar_Cheques.Image = CType(resources.GetObject("btn_Gerar_Cheques.Image"), System.Drawing.Image)
        Me.btn_Gerar_Cheques.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Cheques.Name = "btn_Gerar_Cheques"
        Me.btn_Gerar_Cheques.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Cheques.ToolTipText = "Gerar Cheques dos Titulos Selecionados - Um Cheque para cada Título"
        '
        'btn_Gerar_Cheques_Unico
        '
        Me.btn_Gerar_Cheques_Unico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Cheques_Unico.Enabled = False
        Me.btn_Gerar_Cheques_Unico.Image = CType(resources.GetObject("btn_Gerar_Cheques_Unico.Image"), System.Drawing.Image)
        Me.btn_Gerar_Cheques_Unico.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Cheques_Unico.Name = "btn_Gerar_Cheques_Unico"
        Me.btn_Gerar_Cheques_Unico.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Cheques_Unico.ToolTipText = "Gerar Cheques dos Titulos Selecionados - Um Único Cheque"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Baixa_Coletiva
        '
        Me.btn_Baixa_Coletiva.CheckOnClick = True
        Me.btn_Baixa_Coletiva.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Baixa_Coletiva.Image = CType(resources.GetObject("btn_Baixa_Coletiva.Image"), System.Drawing.Image)
        Me.btn_Baixa_Coletiva.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Baixa_Coletiva.Name = "btn_Baixa_Coletiva"
        Me.btn_Baixa_Coletiva.Size = New System.Drawing.Size(23, 22)
        Me.btn_Baixa_Coletiva.Text = "ToolStripButton6"
        Me.btn_Baixa_Coletiva.ToolTipText = "Baixar Todos os Titulos Selecionados"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btn_GeraCR_Agrupado
        '
        Me.btn_GeraCR_Agrupado.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_GeraCR_Agrupado.Image = CType(resources.GetObject("btn_GeraCR_Agrupado.Image"), System.Drawing.Image)
        Me.btn_GeraCR_Agrupado.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_GeraCR_Agrupado.Name = "btn_GeraCR_Agrupado"
        Me.btn_GeraCR_Agrupado.Size = New System.Drawing.Size(23, 22)
        Me.btn_GeraCR_Agrupado.ToolTipText = "Gerar um Único Lançamento no Contas a Receber"
        '
        'btn_GeraCP_Agrupado
        '
        Me.btn_GeraCP_Agrupado.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_GeraCP_Agrupado.Enabled = False
        Me.btn_GeraCP_Agrupado.Image = CType(resources.GetObject("btn_GeraCP_Agrupado.Image"), System.Drawing.Image)
        Me.btn_GeraCP_Agrupado.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_GeraCP_Agrupado.Name = "btn_GeraCP_Agrupado"
        Me.btn_GeraCP_Agrupado.Size = New System.Drawing.Size(23, 22)
        Me.btn_GeraCP_Agrupado.ToolTipText = "Gerar um Único Lançamento no Contas a Pagar"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Imprimir_Recibos, Me.btn_Imprimir_Espelho})
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Imprimir_Recibos
        '
        Me.btn_Imprimir_Recibos.Name = "btn_Imprimir_Recibos"
        Me.btn_Imprimir_Recibos.Size = New System.Drawing.Size(292, 22)
        Me.btn_Imprimir_Recibos.Text = "Imprimir Recibo dos Títulos Selecionados"
        '
        'btn_Imprimir_Espelho
        '
        Me.btn_Imprimir_Espelho.Name = "btn_Imprimir_Espelho"
        Me.btn_Imprimir_Espelho.Size = New System.Drawing.Size(292, 22)
        Me.btn_Imprimir_Espelho.Text = "Imprimir Espelho dos Títulos Pesquisados"
        Me.btn_Imprimir_Espelho.Visible = False
        '
        'btn_SituacaoTitulos
        '
        Me.btn_SituacaoTitulos.CheckOnClick = True
        Me.btn_SituacaoTitulos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_SituacaoTitulos.Image = CType(resources.GetObject("btn_SituacaoTitulos.Image"), System.Drawing.Image)
        Me.btn_SituacaoTitulos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_SituacaoTitulos.Name = "btn_SituacaoTitulos"
        Me.btn_SituacaoTitulos.Size = New System.Drawing.Size(23, 22)
        Me.btn_SituacaoTitulos.ToolTipText = "Atualizar Situação de Títulos"
        '
        'gb_Filtro
        '
        Me.gb_Filtro.Controls.Add(Me.txt_Cod_Barras_Carne)
        Me.gb_Filtro.Controls.Add(Me.Label16)
        Me.gb_Filtro.Controls.Add(Me.txt_PrMulta_Mensal)
        Me.gb_Filtro.Controls.Add(Me.Label25)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDias_Tolerancia)
        Me.gb_Filtro.Controls.Add(Me.txt_PrJuros_Mensal)
        Me.gb_Filtro.Controls.Add(Me.Label18)
        Me.gb_Filtro.Controls.Add(Me.txt_DtBase_Juros)
        Me.gb_Filtro.Controls.Add(Me.Label21)
        Me.gb_Filtro.Controls.Add(Me.txt_DtEmissao_Inicial)
        Me.gb_Filtro.Controls.Add(Me.txt_DtEmissao_Final)
        Me.gb_Filtro.Controls.Add(Me.Label12)
        Me.gb_Filtro.Controls.Add(Me.Label13)
        Me.gb_Filtro.Controls.Add(Me.lab_Situacao)
        Me.gb_Filtro.Controls.Add(Me.cmb_Situacao_Filtro)
        Me.gb_Filtro.Controls.Add(Me.gb_Situacao_Titulo)
        Me.gb_Filtro.Controls.Add(Me.txt_Carteira)
        Me.gb_Filtro.Controls.Add(Me.Label17)
        Me.gb_Filtro.Controls.Add(Me.btn_Carteira)
        Me.gb_Filtro.Controls.Add(Me.lbl_Carteira)
        Me.gb_Filtro.Controls.Add(Me.Label19)
        Me.gb_Filtro.Controls.Add(Me.txt_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.btn_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.lbl_FrPagto)
        Me.gb_Filtro.Controls.Add(Me.lbl_Grupo)
        Me.gb_Filtro.Controls.Add(Me.btn_Grupo)
        Me.gb_Filtro.Controls.Add(Me.lab_Grupo)
        Me.gb_Filtro.Controls.Add(Me.txt_Grupo)
        Me.gb_Filtro.Controls.Add(Me.gb_BaixaColetiva)
        Me.gb_Filtro.Controls.Add(Me.grb_Visualizar)
        Me.gb_Filtro.Controls.Add(Me.lbl_Conta_Corrente)
        Me.gb_Filtro.Controls.Add(Me.btn_Conta_Corrente)
        Me.gb_Filtro.Controls.Add(Me.Label9)
        Me.gb_Filtro.Controls.Add(Me.txt_Conta_Corrente)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.gb_Filtro.Controls.Add(Me.txt_NrDocumento_Final)
        Me.gb_Filtro.Controls.Add(Me.Label3)
        Me.gb_Filtro.Controls.Add(Me.Label5)
        Me.gb_Filtro.Controls.Add(Me.lbl_Entidade)
        Me.gb_Filtro.Controls.Add(Me.btn_Entidade)
        Me.gb_Filtro.Controls.Add(Me.Label8)
        Me.gb_Filtro.Controls.Add(Me.txt_Entidade)
        Me.gb_Filtro.Controls.Add(Me.lbl_Filial)
        Me.gb_Filtro.Controls.Add(Me.btn_Filial)
        Me.gb_Filtro.Controls.Add(Me.Label4)
        Me.gb_Filtro.Controls.Add(Me.ed_Filial)
        Me.gb_Filtro.Controls.Add(Me.lbl_Empresa)
        Me.gb_Filtro.Controls.Add(Me.btn_Empresa)
        Me.gb_Filtro.Controls.Add(Me.Label6)
        Me.gb_Filtro.Controls.Add(Me.ed_Empresa)
        Me.gb_Filtro.Controls.Add(Me.txt_VlInicial)
        Me.gb_Filtro.Controls.Add(Me.txt_VlFinal)
        Me.gb_Filtro.Controls.Add(Me.Label1)
        Me.gb_Filtro.Controls.Add(Me.Label2)
        Me.gb_Filtro.Controls.Add(Me.txt_DtInicial)
        Me.gb_Filtro.Controls.Add(Me.txt_DtFinal)
        Me.gb_Filtro.Controls.Add(Me.Label15)
        Me.gb_Filtro.Controls.Add(Me.Label14)
        Me.gb_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_Filtro.Location = New System.Drawing.Point(0, 25)
        Me.gb_Filtro.Name = "gb_Filtro"
        Me.gb_Filtro.Size = New System.Drawing.Size(1075, 462)
        Me.gb_Filtro.TabIndex = 1
        Me.gb_Filtro.TabStop = False
        Me.gb_Filtro.Text = " Filtros "
        '
        'txt_Cod_Barras_Carne
        '
        Me.txt_Cod_Barras_Carne.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_Barras_Carne.Location = New System.Drawing.Point(169, 431)
        Me.txt_Cod_Barras_Carne.MaxLength = 500
        Me.txt_Cod_Barras_Carne.Name = "txt_Cod_Barras_Carne"
        Me.txt_Cod_Barras_Carne.Size = New System.Drawing.Size(243, 21)
        Me.txt_Cod_Barras_Carne.TabIndex = 27
        Me.txt_Cod_Barras_Carne.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(53, 434)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(96, 13)
        Me.Label16.TabIndex = 218
        Me.Label16.Text = "Cód. Barras Carnê"
        '
        'txt_PrMulta_Mensal
        '
        Me.txt_PrMulta_Mensal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrMulta_Mensal.Location = New System.Drawing.Point(169, 407)
        Me.txt_PrMulta_Mensal.Name = "txt_PrMulta_Mensal"
        Me.txt_PrMulta_Mensal.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrMulta_Mensal.TabIndex = 26
        Me.txt_PrMulta_Mensal.Text = "0,00"
        Me.txt_PrMulta_Mensal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(102, 411)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(47, 13)
        Me.Label25.TabIndex = 216
        Me.Label25.Text = "% Multa"
        '
        'txt_NrDias_Tolerancia
        '
        Me.txt_NrDias_Tolerancia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDias_Tolerancia.Location = New System.Drawing.Point(259, 359)
        Me.txt_NrDias_Tolerancia.Name = "txt_NrDias_Tolerancia"
        Me.txt_NrDias_Tolerancia.Size = New System.Drawing.Size(36, 21)
        Me.txt_NrDias_Tolerancia.TabIndex = 24
        Me.txt_NrDias_Tolerancia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_PrJuros_Mensal
        '
        Me.txt_PrJuros_Mensal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrJuros_Mensal.Location = New System.Drawing.Point(169, 383)
        Me.txt_PrJuros_Mensal.Name = "txt_PrJuros_Mensal"
        Me.txt_PrJuros_Mensal.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrJuros_Mensal.TabIndex = 25
        Me.txt_PrJuros_Mensal.Text = "0,00"
        Me.txt_PrJuros_Mensal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(66, 387)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(83, 13)
        Me.Label18.TabIndex = 215
        Me.Label18.Text = "% Juros Mensal"
        '
        'txt_DtBase_Juros
        '
        Me.txt_DtBase_Juros.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtBase_Juros.Location = New System.Drawing.Point(169, 359)
        Me.txt_DtBase_Juros.Name = "txt_DtBase_Juros"
        Me.txt_DtBase_Juros.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtBase_Juros.TabIndex = 23
        Me.txt_DtBase_Juros.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(28, 362)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(121, 13)
        Me.Label21.TabIndex = 214
        Me.Label21.Text = "Data Base Juros / Multa"
        '
        'txt_DtEmissao_Inicial
        '
        Me.txt_DtEmissao_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao_Inicial.Location = New System.Drawing.Point(169, 140)
        Me.txt_DtEmissao_Inicial.Name = "txt_DtEmissao_Inicial"
        Me.txt_DtEmissao_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtEmissao_Inicial.TabIndex = 6
        Me.txt_DtEmissao_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtEmissao_Final
        '
        Me.txt_DtEmissao_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao_Final.Location = New System.Drawing.Point(326, 140)
        Me.txt_DtEmissao_Final.Name = "txt_DtEmissao_Final"
        Me.txt_DtEmissao_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtEmissao_Final.TabIndex = 7
        Me.txt_DtEmissao_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(287, 144)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 13)
        Me.Label12.TabIndex = 194
        Me.Label12.Text = "à"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(63, 144)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(86, 13)
        Me.Label13.TabIndex = 193
        Me.Label13.Text = "Data Emissão de"
        '
        'lab_Situacao
        '
        Me.lab_Situacao.AutoSize = True
        Me.lab_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Situacao.Location = New System.Drawing.Point(101, 336)
        Me.lab_Situacao.Name = "lab_Situacao"
        Me.lab_Situacao.Size = New System.Drawing.Size(48, 13)
        Me.lab_Situacao.TabIndex = 190
        Me.lab_Situacao.Text = "Situação"
        '
        'cmb_Situacao_Filtro
        '
        Me.cmb_Situacao_Filtro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Situacao_Filtro.FormattingEnabled = True
        Me.cmb_Situacao_Filtro.Items.AddRange(New Object() {"TODOS", "DESCONTADO", "ENDOSSADO", "LUCROS E PERDAS", "CARTÓRIO", "PROTESTADO"})
        Me.cmb_Situacao_Filtro.Location = New System.Drawing.Point(169, 332)
        Me.cmb_Situacao_Filtro.Name = "cmb_Situacao_Filtro"
        Me.cmb_Situacao_Filtro.Size = New System.Drawing.Size(155, 21)
        Me.cmb_Situacao_Filtro.TabIndex = 22
        Me.cmb_Situacao_Filtro.TabStop = False
        '
        'gb_Situacao_Titulo
        '
        Me.gb_Situacao_Titulo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_Situacao_Titulo.Controls.Add(Me.Label24)
        Me.gb_Situacao_Titulo.Controls.Add(Me.cmb_Situacao)
        Me.gb_Situacao_Titulo.Controls.Add(Me.btn_Atualiza_Situacao_Titulo)
        Me.gb_Situacao_Titulo.Controls.Add(Me.Button2)
        Me.gb_Situacao_Titulo.Location = New System.Drawing.Point(663, 271)
        Me.gb_Situacao_Titulo.Name = "gb_Situacao_Titulo"
        Me.gb_Situacao_Titulo.Size = New System.Drawing.Size(397, 58)
        Me.gb_Situacao_Titulo.TabIndex = 29
        Me.gb_Situacao_Titulo.TabStop = False
        Me.gb_Situacao_Titulo.Text = " Situação Atual do Títulos "
        Me.gb_Situacao_Titulo.Visible = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(11, 28)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(56, 13)
        Me.Label24.TabIndex = 175
        Me.Label24.Text = "Situação"
        '
        'cmb_Situacao
        '
        Me.cmb_Situacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Situacao.FormattingEnabled = True
        Me.cmb_Situacao.Items.AddRange(New Object() {"DESCONTADO", "ENDOSSADO", "LUCROS E PERDAS", "CARTÓRIO", "PROTESTADO", "LIMPAR"})
        Me.cmb_Situacao.Location = New System.Drawing.Point(82, 24)
        Me.cmb_Situacao.Name = "cmb_Situacao"
        Me.cmb_Situacao.Size = New System.Drawing.Size(155, 21)
        Me.cmb_Situacao.TabIndex = 174
        Me.cmb_Situacao.TabStop = False
        '
        'btn_Atualiza_Situacao_Titulo
        '
        Me.btn_Atualiza_Situacao_Titulo.Location = New System.Drawing.Point(240, 23)
        Me.btn_Atualiza_Situacao_Titulo.Name = "btn_Atualiza_Situacao_Titulo"
        Me.btn_Atualiza_Situacao_Titulo.Size = New System.Drawing.Size(75, 23)
        Me.btn_Atualiza_Situacao_Titulo.TabIndex = 8
        Me.btn_Atualiza_Situacao_Titulo.Text = "&Executar"
        Me.btn_Atualiza_Situacao_Titulo.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(321, 23)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "&Cancelar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(169, 308)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 20
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(103, 312)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(46, 13)
        Me.Label17.TabIndex = 186
        Me.Label17.Text = "Carteira"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(229, 307)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(27, 23)
        Me.btn_Carteira.TabIndex = 21
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(260, 312)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 187
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(55, 288)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 13)
        Me.Label19.TabIndex = 182
        Me.Label19.Text = "Forma Pagamento"
        '
        'txt_FrPagto
        '
        Me.txt_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FrPagto.Location = New System.Drawing.Point(169, 284)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Size = New System.Drawing.Size(60, 21)
        Me.txt_FrPagto.TabIndex = 18
        Me.txt_FrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_FrPagto
        '
        Me.btn_FrPagto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FrPagto.Location = New System.Drawing.Point(229, 283)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Size = New System.Drawing.Size(27, 23)
        Me.btn_FrPagto.TabIndex = 19
        Me.btn_FrPagto.TabStop = False
        Me.btn_FrPagto.Text = "..."
        Me.btn_FrPagto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FrPagto.UseVisualStyleBackColor = True
        '
        'lbl_FrPagto
        '
        Me.lbl_FrPagto.AutoSize = True
        Me.lbl_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FrPagto.Location = New System.Drawing.Point(260, 288)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FrPagto.TabIndex = 183
        Me.lbl_FrPagto.Text = "FORMA DE PAGAMENTO"
        '
        'lbl_Grupo
        '
        Me.lbl_Grupo.AutoSize = True
        Me.lbl_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Grupo.Location = New System.Drawing.Point(259, 264)
        Me.lbl_Grupo.Name = "lbl_Grupo"
        Me.lbl_Grupo.Size = New System.Drawing.Size(46, 13)
        Me.lbl_Grupo.TabIndex = 179
        Me.lbl_Grupo.Text = "GRUPO"
        '
        'btn_Grupo
        '
        Me.btn_Grupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Grupo.Location = New System.Drawing.Point(229, 259)
        Me.btn_Grupo.Name = "btn_Grupo"
        Me.btn_Grupo.Size = New System.Drawing.Size(27, 23)
        Me.btn_Grupo.TabIndex = 17
        Me.btn_Grupo.TabStop = False
        Me.btn_Grupo.Text = "..."
        Me.btn_Grupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Grupo.UseVisualStyleBackColor = True
        '
        'lab_Grupo
        '
        Me.lab_Grupo.AutoSize = True
        Me.lab_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Grupo.Location = New System.Drawing.Point(68, 264)
        Me.lab_Grupo.Name = "lab_Grupo"
        Me.lab_Grupo.Size = New System.Drawing.Size(81, 13)
        Me.lab_Grupo.TabIndex = 178
        Me.lab_Grupo.Text = "Grupo Entidade"
        '
        'txt_Grupo
        '
        Me.txt_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Grupo.Location = New System.Drawing.Point(169, 260)
        Me.txt_Grupo.Name = "txt_Grupo"
        Me.txt_Grupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Grupo.TabIndex = 16
        Me.txt_Grupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gb_BaixaColetiva
        '
        Me.gb_BaixaColetiva.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_BaixaColetiva.Controls.Add(Me.lblFormaPagamento)
        Me.gb_BaixaColetiva.Controls.Add(Me.btnFormaPagamento)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label30)
        Me.gb_BaixaColetiva.Controls.Add(Me.txtFormaPagamento)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label28)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label10)
        Me.gb_BaixaColetiva.Controls.Add(Me.ComboBox1)
        Me.gb_BaixaColetiva.Controls.Add(Me.txt_NrCheque)
        Me.gb_BaixaColetiva.Controls.Add(Me.btn_Executa_Baixa)
        Me.gb_BaixaColetiva.Controls.Add(Me.btn_Cancelar_Baixa)
        Me.gb_BaixaColetiva.Controls.Add(Me.lbl_Moeda)
        Me.gb_BaixaColetiva.Controls.Add(Me.btn_Moeda)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label20)
        Me.gb_BaixaColetiva.Controls.Add(Me.txt_Moeda)
        Me.gb_BaixaColetiva.Controls.Add(Me.txt_DtRecebimento)
        Me.gb_BaixaColetiva.Controls.Add(Me.lab_DtColetiva)
        Me.gb_BaixaColetiva.Controls.Add(Me.lbl_Historico)
        Me.gb_BaixaColetiva.Controls.Add(Me.btn_Historico)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label7)
        Me.gb_BaixaColetiva.Controls.Add(Me.txt_Historico)
        Me.gb_BaixaColetiva.Controls.Add(Me.lbl_Conta_Corrente_Baixa)
        Me.gb_BaixaColetiva.Controls.Add(Me.btn_Conta_Corrente_Baixa)
        Me.gb_BaixaColetiva.Controls.Add(Me.Label11)
        Me.gb_BaixaColetiva.Controls.Add(Me.txt_Conta_Corrente_Baixa)
        Me.gb_BaixaColetiva.Location = New System.Drawing.Point(663, 20)
        Me.gb_BaixaColetiva.Name = "gb_BaixaColetiva"
        Me.gb_BaixaColetiva.Size = New System.Drawing.Size(405, 245)
        Me.gb_BaixaColetiva.TabIndex = 28
        Me.gb_BaixaColetiva.TabStop = False
        Me.gb_BaixaColetiva.Text = " Dados para Baixa Coletiva dos Lançamentos "
        Me.gb_BaixaColetiva.Visible = False
        '
        'lblFormaPagamento
        '
        Me.lblFormaPagamento.AutoSize = True
        Me.lblFormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormaPagamento.Location = New System.Drawing.Point(257, 104)
        Me.lblFormaPagamento.Name = "lblFormaPagamento"
        Me.lblFormaPagamento.Size = New System.Drawing.Size(119, 13)
        Me.lblFormaPagamento.TabIndex = 101
        Me.lblFormaPagamento.Text = "FORMA PAGAMENTO"
        '
        'btnFormaPagamento
        '
        Me.btnFormaPagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFormaPagamento.Location = New System.Drawing.Point(222, 99)
        Me.btnFormaPagamento.Name = "btnFormaPagamento"
        Me.btnFormaPagamento.Size = New System.Drawing.Size(27, 23)
        Me.btnFormaPagamento.TabIndex = 7
        Me.btnFormaPagamento.TabStop = False
        Me.btnFormaPagamento.Text = "..."
        Me.btnFormaPagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFormaPagamento.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(27, 104)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(109, 13)
        Me.Label30.TabIndex = 100
        Me.Label30.Text = "Forma de Pagamento"
        '
        'txtFormaPagamento
        '
        Me.txtFormaPagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormaPagamento.Location = New System.Drawing.Point(162, 100)
        Me.txtFormaPagamento.Name = "txtFormaPagamento"
        Me.txtFormaPagamento.Size = New System.Drawing.Size(60, 21)
        Me.txtFormaPagamento.TabIndex = 6
        Me.txtFormaPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label28.Location = New System.Drawing.Point(28, 177)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(109, 13)
        Me.Label28.TabIndex = 106
        Me.Label28.Text = "Utilizar Adiantamento"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(52, 152)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 13)
        Me.Label10.TabIndex = 105
        Me.Label10.Text = "Número Cheque"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Não", "Sim"})
        Me.ComboBox1.Location = New System.Drawing.Point(162, 173)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(87, 21)
        Me.ComboBox1.TabIndex = 10
        Me.ComboBox1.TabStop = False
        '
        'txt_NrCheque
        '
        Me.txt_NrCheque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrCheque.Location = New System.Drawing.Point(162, 148)
        Me.txt_NrCheque.Name = "txt_NrCheque"
        Me.txt_NrCheque.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrCheque.TabIndex = 9
        Me.txt_NrCheque.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Executa_Baixa
        '
        Me.btn_Executa_Baixa.Location = New System.Drawing.Point(162, 200)
        Me.btn_Executa_Baixa.Name = "btn_Executa_Baixa"
        Me.btn_Executa_Baixa.Size = New System.Drawing.Size(75, 23)
        Me.btn_Executa_Baixa.TabIndex = 11
        Me.btn_Executa_Baixa.Text = "&Baixar"
        Me.btn_Executa_Baixa.UseVisualStyleBackColor = True
        '
        'btn_Cancelar_Baixa
        '
        Me.btn_Cancelar_Baixa.Location = New System.Drawing.Point(243, 200)
        Me.btn_Cancelar_Baixa.Name = "btn_Cancelar_Baixa"
        Me.btn_Cancelar_Baixa.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancelar_Baixa.TabIndex = 12
        Me.btn_Cancelar_Baixa.Text = "&Cancelar"
        Me.btn_Cancelar_Baixa.UseVisualStyleBackColor = True
        '
        'lbl_Moeda
        '
        Me.lbl_Moeda.AutoSize = True
        Me.lbl_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Moeda.Location = New System.Drawing.Point(257, 32)
        Me.lbl_Moeda.Name = "lbl_Moeda"
        Me.lbl_Moeda.Size = New System.Drawing.Size(47, 13)
        Me.lbl_Moeda.TabIndex = 102
        Me.lbl_Moeda.Text = "MOEDA"
        '
        'btn_Moeda
        '
        Me.btn_Moeda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Moeda.Location = New System.Drawing.Point(222, 27)
        Me.btn_Moeda.Name = "btn_Moeda"
        Me.btn_Moeda.Size = New System.Drawing.Size(27, 23)
        Me.btn_Moeda.TabIndex = 1
        Me.btn_Moeda.TabStop = False
        Me.btn_Moeda.Text = "..."
        Me.btn_Moeda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Moeda.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(91, 32)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(45, 13)
        Me.Label20.TabIndex = 101
        Me.Label20.Text = "Moeda"
        '
        'txt_Moeda
        '
        Me.txt_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Moeda.Location = New System.Drawing.Point(162, 28)
        Me.txt_Moeda.Name = "txt_Moeda"
        Me.txt_Moeda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Moeda.TabIndex = 0
        Me.txt_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtRecebimento
        '
        Me.txt_DtRecebimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtRecebimento.Location = New System.Drawing.Point(162, 124)
        Me.txt_DtRecebimento.Name = "txt_DtRecebimento"
        Me.txt_DtRecebimento.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtRecebimento.TabIndex = 8
        Me.txt_DtRecebimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_DtColetiva
        '
        Me.lab_DtColetiva.AutoSize = True
        Me.lab_DtColetiva.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_DtColetiva.Location = New System.Drawing.Point(24, 128)
        Me.lab_DtColetiva.Name = "lab_DtColetiva"
        Me.lab_DtColetiva.Size = New System.Drawing.Size(112, 13)
        Me.lab_DtColetiva.TabIndex = 102
        Me.lab_DtColetiva.Text = "Data Recebimento"
        '
        'lbl_Historico
        '
        Me.lbl_Historico.AutoSize = True
        Me.lbl_Historico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Historico.Location = New System.Drawing.Point(257, 80)
        Me.lbl_Historico.Name = "lbl_Historico"
        Me.lbl_Historico.Size = New System.Drawing.Size(70, 13)
        Me.lbl_Historico.TabIndex = 99
        Me.lbl_Historico.Text = "HISTÓRICO"
        '
        'btn_Historico
        '
        Me.btn_Historico.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Historico.Location = New System.Drawing.Point(222, 75)
        Me.btn_Historico.Name = "btn_Historico"
        Me.btn_Historico.Size = New System.Drawing.Size(27, 23)
        Me.btn_Historico.TabIndex = 5
        Me.btn_Historico.TabStop = False
        Me.btn_Historico.Text = "..."
        Me.btn_Historico.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Historico.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(30, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(106, 13)
        Me.Label7.TabIndex = 98
        Me.Label7.Text = "Histórico Contábil"
        '
        'txt_Historico
        '
        Me.txt_Historico.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Historico.Location = New System.Drawing.Point(162, 76)
        Me.txt_Historico.Name = "txt_Historico"
        Me.txt_Historico.Size = New System.Drawing.Size(60, 21)
        Me.txt_Historico.TabIndex = 4
        Me.txt_Historico.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Conta_Corrente_Baixa
        '
        Me.lbl_Conta_Corrente_Baixa.AutoSize = True
        Me.lbl_Conta_Corrente_Baixa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Corrente_Baixa.Location = New System.Drawing.Point(257, 56)
        Me.lbl_Conta_Corrente_Baixa.Name = "lbl_Conta_Corrente_Baixa"
        Me.lbl_Conta_Corrente_Baixa.Size = New System.Drawing.Size(104, 13)
        Me.lbl_Conta_Corrente_Baixa.TabIndex = 97
        Me.lbl_Conta_Corrente_Baixa.Text = "CONTA CORRENTE"
        '
        'btn_Conta_Corrente_Baixa
        '
        Me.btn_Conta_Corrente_Baixa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Corrente_Baixa.Location = New System.Drawing.Point(222, 51)
        Me.btn_Conta_Corrente_Baixa.Name = "btn_Conta_Corrente_Baixa"
        Me.btn_Conta_Corrente_Baixa.Size = New System.Drawing.Size(27, 23)
        Me.btn_Conta_Corrente_Baixa.TabIndex = 3
        Me.btn_Conta_Corrente_Baixa.TabStop = False
        Me.btn_Conta_Corrente_Baixa.Text = "..."
        Me.btn_Conta_Corrente_Baixa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Corrente_Baixa.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(43, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(93, 13)
        Me.Label11.TabIndex = 96
        Me.Label11.Text = "Conta Corrente"
        '
        'txt_Conta_Corrente_Baixa
        '
        Me.txt_Conta_Corrente_Baixa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Corrente_Baixa.Location = New System.Drawing.Point(162, 52)
        Me.txt_Conta_Corrente_Baixa.Name = "txt_Conta_Corrente_Baixa"
        Me.txt_Conta_Corrente_Baixa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Corrente_Baixa.TabIndex = 2
        Me.txt_Conta_Corrente_Baixa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'grb_Visualizar
        '
        Me.grb_Visualizar.Controls.Add(Me.X_EmAberto)
        Me.grb_Visualizar.Controls.Add(Me.X_Todos)
        Me.grb_Visualizar.Controls.Add(Me.X_Baixados)
        Me.grb_Visualizar.Controls.Add(Me.X_Vencidos)
        Me.grb_Visualizar.Controls.Add(Me.X_AVencer)
        Me.grb_Visualizar.Location = New System.Drawing.Point(150, 20)
        Me.grb_Visualizar.Name = "grb_Visualizar"
        Me.grb_Visualizar.Size = New System.Drawing.Size(465, 39)
        Me.grb_Visualizar.TabIndex = 24
        Me.grb_Visualizar.TabStop = False
        Me.grb_Visualizar.Text = " Filtrar Lançamentos "
        '
        'X_EmAberto
        '
        Me.X_EmAberto.AutoSize = True
        Me.X_EmAberto.Checked = True
        Me.X_EmAberto.Location = New System.Drawing.Point(11, 16)
        Me.X_EmAberto.Name = "X_EmAberto"
        Me.X_EmAberto.Size = New System.Drawing.Size(75, 17)
        Me.X_EmAberto.TabIndex = 4
        Me.X_EmAberto.TabStop = True
        Me.X_EmAberto.Text = "Em Aberto"
        Me.X_EmAberto.UseVisualStyleBackColor = True
        '
        'X_Todos
        '
        Me.X_Todos.AutoSize = True
        Me.X_Todos.Location = New System.Drawing.Point(389, 16)
        Me.X_Todos.Name = "X_Todos"
        Me.X_Todos.Size = New System.Drawing.Size(54, 17)
        Me.X_Todos.TabIndex = 3
        Me.X_Todos.Text = "Todos"
        Me.X_Todos.UseVisualStyleBackColor = True
        '
        'X_Baixados
        '
        Me.X_Baixados.AutoSize = True
        Me.X_Baixados.Location = New System.Drawing.Point(296, 16)
        Me.X_Baixados.Name = "X_Baixados"
        Me.X_Baixados.Size = New System.Drawing.Size(68, 17)
        Me.X_Baixados.TabIndex = 2
        Me.X_Baixados.Text = "Baixados"
        Me.X_Baixados.UseVisualStyleBackColor = True
        '
        'X_Vencidos
        '
        Me.X_Vencidos.AutoSize = True
        Me.X_Vencidos.Location = New System.Drawing.Point(204, 16)
        Me.X_Vencidos.Name = "X_Vencidos"
        Me.X_Vencidos.Size = New System.Drawing.Size(67, 17)
        Me.X_Vencidos.TabIndex = 1
        Me.X_Vencidos.Text = "Vencidos"
        Me.X_Vencidos.UseVisualStyleBackColor = True
        '
        'X_AVencer
        '
        Me.X_AVencer.AutoSize = True
        Me.X_AVencer.Location = New System.Drawing.Point(111, 16)
        Me.X_AVencer.Name = "X_AVencer"
        Me.X_AVencer.Size = New System.Drawing.Size(68, 17)
        Me.X_AVencer.TabIndex = 0
        Me.X_AVencer.Text = "A Vencer"
        Me.X_AVencer.UseVisualStyleBackColor = True
        '
        'lbl_Conta_Corrente
        '
        Me.lbl_Conta_Corrente.AutoSize = True
        Me.lbl_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Conta_Corrente.Location = New System.Drawing.Point(260, 240)
        Me.lbl_Conta_Corrente.Name = "lbl_Conta_Corrente"
        Me.lbl_Conta_Corrente.Size = New System.Drawing.Size(104, 13)
        Me.lbl_Conta_Corrente.TabIndex = 97
        Me.lbl_Conta_Corrente.Text = "CONTA CORRENTE"
        '
        'btn_Conta_Corrente
        '
        Me.btn_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Conta_Corrente.Location = New System.Drawing.Point(229, 235)
        Me.btn_Conta_Corrente.Name = "btn_Conta_Corrente"
        Me.btn_Conta_Corrente.Size = New System.Drawing.Size(27, 23)
        Me.btn_Conta_Corrente.TabIndex = 15
        Me.btn_Conta_Corrente.Text = "..."
        Me.btn_Conta_Corrente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Conta_Corrente.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(67, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(82, 13)
        Me.Label9.TabIndex = 96
        Me.Label9.Text = "Conta Corrente"
        '
        'txt_Conta_Corrente
        '
        Me.txt_Conta_Corrente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conta_Corrente.Location = New System.Drawing.Point(169, 236)
        Me.txt_Conta_Corrente.Name = "txt_Conta_Corrente"
        Me.txt_Conta_Corrente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Conta_Corrente.TabIndex = 14
        Me.txt_Conta_Corrente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(169, 188)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Inicial.TabIndex = 10
        Me.txt_NrDocumento_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(326, 188)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrDocumento_Final.TabIndex = 11
        Me.txt_NrDocumento_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(287, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 93
        Me.Label3.Text = "à"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(48, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 13)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Número Documento"
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.AutoSize = True
        Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade.Location = New System.Drawing.Point(260, 216)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Entidade.TabIndex = 89
        Me.lbl_Entidade.Text = "ENTIDADE"
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade.Location = New System.Drawing.Point(229, 211)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(27, 23)
        Me.btn_Entidade.TabIndex = 13
        Me.btn_Entidade.Text = "..."
        Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(100, 216)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 88
        Me.Label8.Text = "Entidade"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(169, 212)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade.TabIndex = 12
        Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(260, 96)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 87
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(229, 91)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(27, 23)
        Me.btn_Filial.TabIndex = 3
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(122, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "Filial"
        '
        'ed_Filial
        '
        Me.ed_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Filial.Location = New System.Drawing.Point(169, 92)
        Me.ed_Filial.Name = "ed_Filial"
        Me.ed_Filial.Size = New System.Drawing.Size(60, 21)
        Me.ed_Filial.TabIndex = 2
        Me.ed_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(260, 72)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 85
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(229, 67)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(27, 23)
        Me.btn_Empresa.TabIndex = 1
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(101, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 84
        Me.Label6.Text = "Empresa"
        '
        'ed_Empresa
        '
        Me.ed_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Empresa.Location = New System.Drawing.Point(169, 68)
        Me.ed_Empresa.Name = "ed_Empresa"
        Me.ed_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.ed_Empresa.TabIndex = 0
        Me.ed_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_VlInicial
        '
        Me.txt_VlInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlInicial.Location = New System.Drawing.Point(169, 164)
        Me.txt_VlInicial.Name = "txt_VlInicial"
        Me.txt_VlInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlInicial.TabIndex = 8
        Me.txt_VlInicial.Text = "0,00"
        Me.txt_VlInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_VlFinal
        '
        Me.txt_VlFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFinal.Location = New System.Drawing.Point(326, 164)
        Me.txt_VlFinal.Name = "txt_VlFinal"
        Me.txt_VlFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlFinal.TabIndex = 9
        Me.txt_VlFinal.Text = "0,00"
        Me.txt_VlFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(287, 168)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "à"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(103, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Valor de"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(169, 116)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 4
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(326, 116)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 5
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(287, 120)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "à"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(72, 120)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 13)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Vencimento de"
        '
        'pnl_Titulos
        '
        Me.pnl_Titulos.Controls.Add(Me.tab_Titulos)
        Me.pnl_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Titulos.Location = New System.Drawing.Point(0, 487)
        Me.pnl_Titulos.Name = "pnl_Titulos"
        Me.pnl_Titulos.Size = New System.Drawing.Size(1075, 159)
        Me.pnl_Titulos.TabIndex = 103
        '
        'tab_Titulos
        '
        Me.tab_Titulos.Controls.Add(Me.tab_Contas_AReceber)
        Me.tab_Titulos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Titulos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Titulos.Location = New System.Drawing.Point(0, 0)
        Me.tab_Titulos.Name = "tab_Titulos"
        Me.tab_Titulos.SelectedIndex = 0
        Me.tab_Titulos.Size = New System.Drawing.Size(1075, 159)
        Me.tab_Titulos.TabIndex = 0
        '
        'tab_Contas_AReceber
        '
        Me.tab_Contas_AReceber.Controls.Add(Me.dgv_Contas_AReceber)
        Me.tab_Contas_AReceber.Location = New System.Drawing.Point(4, 22)
        Me.tab_Contas_AReceber.Name = "tab_Contas_AReceber"
        Me.tab_Contas_AReceber.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Contas_AReceber.Size = New System.Drawing.Size(1067, 133)
        Me.tab_Contas_AReceber.TabIndex = 0
        Me.tab_Contas_AReceber.Text = "Contas a Receber"
        Me.tab_Contas_AReceber.UseVisualStyleBackColor = True
        '
        'dgv_Contas_AReceber
        '
        Me.dgv_Contas_AReceber.AllowUserToAddRows = False
        Me.dgv_Contas_AReceber.AllowUserToDeleteRows = False
        Me.dgv_Contas_AReceber.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Contas_AReceber.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Contas_AReceber.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Contas_AReceber.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Contas_AReceber.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.X_BAIXAR, Me.CD_LANCAMENTO, Me.CD_FILIAL, Me.CD_EMPRESA, Me.DS_ABREVIACAO_CARTEIRA, Me.CD_FORMA_PAGAMENTO, Me.CD_PORTADOR, Me.DS_ESPECIE, Me.DT_EMISSAO, Me.DT_VENCIMENTO, Me.NR_ATRASO_CR, Me.VL_PARCELA, Me.NR_PARCELA, Me.NR_PARCELAS, Me.NR_DOCUMENTO, Me.CD_CLIENTE, Me.DS_CLIENTE, Me.DS_SITUACAO, Me.VL_RECEBIDO, Me.VL_DESCONTO, Me.VL_JURO, Me.DT_PAGAMENTO_CR, Me.VL_SALDO, Me.VL_JUROS_MENSAL, Me.VL_MULTA_MENSAL, Me.VL_SALDO_JUROS, Me.X_MOVIMENTA_LIMITE_CREDITO, Me.CD_NOTA_FATURAMENTO, Me.CD_ID, Me.CD_ID_BAIXA, Me.CD_ITEM})
        Me.dgv_Contas_AReceber.DisplaySumRowHeader = False
        Me.dgv_Contas_AReceber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Contas_AReceber.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Contas_AReceber.Margin = New System.Windows.Forms.Padding(0)
        Me.dgv_Contas_AReceber.Name = "dgv_Contas_AReceber"
        Me.dgv_Contas_AReceber.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Contas_AReceber.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Contas_AReceber.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Contas_AReceber.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgv_Contas_AReceber.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Contas_AReceber.Size = New System.Drawing.Size(1061, 127)
        Me.dgv_Contas_AReceber.SummaryColumns = New String() {"VL_RECEBIDO", "VL_SALDO"}
        Me.dgv_Contas_AReceber.SummaryRowBackColor = System.Drawing.Color.Silver
        Me.dgv_Contas_AReceber.SummaryRowSpace = 5
        Me.dgv_Contas_AReceber.SummaryRowVisible = False
        Me.dgv_Contas_AReceber.SumRowHeaderText = "SUM"
        Me.dgv_Contas_AReceber.SumRowHeaderTextBold = False
        Me.dgv_Contas_AReceber.TabIndex = 107
        '
        'X_BAIXAR
        '
        Me.X_BAIXAR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_BAIXAR.DataPropertyName = "X_BAIXAR"
        Me.X_BAIXAR.FalseValue = "0"
        Me.X_BAIXAR.HeaderText = "Selecionar"
        Me.X_BAIXAR.Name = "X_BAIXAR"
        Me.X_BAIXAR.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.X_BAIXAR.TrueValue = "1"
        Me.X_BAIXAR.Width = 70
        '
        'CD_LANCAMENTO
        '
        Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.HeaderText = "Cód."
        Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.Visible = False
        Me.CD_LANCAMENTO.Width = 56
        '
        'CD_FILIAL
        '
        Me.CD_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FILIAL.DataPropertyName = "CD_FILIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FILIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_FILIAL.HeaderText = "FL."
        Me.CD_FILIAL.Name = "CD_FILIAL"
        Me.CD_FILIAL.ReadOnly = True
        Me.CD_FILIAL.Width = 30
        '
        'CD_EMPRESA
        '
        Me.CD_EMPRESA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_EMPRESA.DataPropertyName = "CD_EMPRESA"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_EMPRESA.DefaultCellStyle = DataGridViewCellStyle4
        Me.CD_EMPRESA.HeaderText = "Emp."
        Me.CD_EMPRESA.Name = "CD_EMPRESA"
        Me.CD_EMPRESA.ReadOnly = True
        Me.CD_EMPRESA.Visible = False
        '
        'DS_ABREVIACAO_CARTEIRA
        '
        Me.DS_ABREVIACAO_CARTEIRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ABREVIACAO_CARTEIRA.DataPropertyName = "DS_ABREVIACAO_CARTEIRA"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_ABREVIACAO_CARTEIRA.DefaultCellStyle = DataGridViewCellStyle5
        Me.DS_ABREVIACAO_CARTEIRA.HeaderText = "CT"
        Me.DS_ABREVIACAO_CARTEIRA.Name = "DS_ABREVIACAO_CARTEIRA"
        Me.DS_ABREVIACAO_CARTEIRA.ReadOnly = True
        Me.DS_ABREVIACAO_CARTEIRA.Width = 30
        '
        'CD_FORMA_PAGAMENTO
        '
        Me.CD_FORMA_PAGAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_FORMA_PAGAMENTO.DataPropertyName = "CD_FORMA_PAGAMENTO"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_FORMA_PAGAMENTO.DefaultCellStyle = DataGridViewCellStyle6
        Me.CD_FORMA_PAGAMENTO.HeaderText = "FR"
        Me.CD_FORMA_PAGAMENTO.Name = "CD_FORMA_PAGAMENTO"
        Me.CD_FORMA_PAGAMENTO.ReadOnly = True
        Me.CD_FORMA_PAGAMENTO.Visible = False
        '
        'CD_PORTADOR
        '
        Me.CD_PORTADOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_PORTADOR.DataPropertyName = "CD_PORTADOR"
        Me.CD_PORTADOR.HeaderText = "Cod."
        Me.CD_PORTADOR.Name = "CD_PORTADOR"
        Me.CD_PORTADOR.ReadOnly = True
        Me.CD_PORTADOR.Visible = False
        '
        'DS_ESPECIE
        '
        Me.DS_ESPECIE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ESPECIE.DataPropertyName = "DS_ESPECIE"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_ESPECIE.DefaultCellStyle = DataGridViewCellStyle7
        Me.DS_ESPECIE.HeaderText = "Esp."
        Me.DS_ESPECIE.Name = "DS_ESPECIE"
        Me.DS_ESPECIE.ReadOnly = True
        Me.DS_ESPECIE.Width = 35
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle8
        Me.DT_EMISSAO.HeaderText = "Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        Me.DT_EMISSAO.ReadOnly = True
        Me.DT_EMISSAO.Width = 75
        '
        'DT_VENCIMENTO
        '
        Me.DT_VENCIMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_VENCIMENTO.DataPropertyName = "DT_VENCIMENTO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_VENCIMENTO.DefaultCellStyle = DataGridViewCellStyle9
        Me.DT_VENCIMENTO.HeaderText = "Vencimento"
        Me.DT_VENCIMENTO.Name = "DT_VENCIMENTO"
        Me.DT_VENCIMENTO.ReadOnly = True
        Me.DT_VENCIMENTO.Width = 85
        '
        'NR_ATRASO_CR
        '
        Me.NR_ATRASO_CR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_ATRASO_CR.DataPropertyName = "NR_ATRASO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_ATRASO_CR.DefaultCellStyle = DataGridViewCellStyle10
        Me.NR_ATRASO_CR.HeaderText = "Atraso"
        Me.NR_ATRASO_CR.Name = "NR_ATRASO_CR"
        Me.NR_ATRASO_CR.ReadOnly = True
        Me.NR_ATRASO_CR.Width = 50
        '
        'VL_PARCELA
        '
        Me.VL_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_PARCELA.DataPropertyName = "VL_PARCELA"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "N2"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.VL_PARCELA.DefaultCellStyle = DataGridViewCellStyle11
        Me.VL_PARCELA.HeaderText = "Parcela"
        Me.VL_PARCELA.Name = "VL_PARCELA"
        Me.VL_PARCELA.ReadOnly = True
        Me.VL_PARCELA.Width = 80
        '
        'NR_PARCELA
        '
        Me.NR_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELA.DataPropertyName = "NR_PARCELA"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELA.DefaultCellStyle = DataGridViewCellStyle12
        Me.NR_PARCELA.HeaderText = "PR"
        Me.NR_PARCELA.Name = "NR_PARCELA"
        Me.NR_PARCELA.ReadOnly = True
        Me.NR_PARCELA.Width = 30
        '
        'NR_PARCELAS
        '
        Me.NR_PARCELAS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELAS.DataPropertyName = "NR_PARCELAS"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELAS.DefaultCellStyle = DataGridViewCellStyle13
        Me.NR_PARCELAS.HeaderText = "PRS"
        Me.NR_PARCELAS.Name = "NR_PARCELAS"
        Me.NR_PARCELAS.ReadOnly = True
        Me.NR_PARCELAS.Width = 35
        '
        'NR_DOCUMENTO
        '
        Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO.DataPropertyName = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.HeaderText = "Doc."
        Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.ReadOnly = True
        Me.NR_DOCUMENTO.Width = 50
        '
        'CD_CLIENTE
        '
        Me.CD_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CLIENTE.DataPropertyName = "CD_CLIENTE"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CLIENTE.DefaultCellStyle = DataGridViewCellStyle14
        Me.CD_CLIENTE.HeaderText = "Cód."
        Me.CD_CLIENTE.Name = "CD_CLIENTE"
        Me.CD_CLIENTE.ReadOnly = True
        Me.CD_CLIENTE.Width = 40
        '
        'DS_CLIENTE
        '
        Me.DS_CLIENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_CLIENTE.DataPropertyName = "DS_CLIENTE"
        Me.DS_CLIENTE.HeaderText = "Cliente"
        Me.DS_CLIENTE.Name = "DS_CLIENTE"
        Me.DS_CLIENTE.ReadOnly = True
        '
        'DS_SITUACAO
        '
        Me.DS_SITUACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SITUACAO.DataPropertyName = "DS_SITUACAO"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_SITUACAO.DefaultCellStyle = DataGridViewCellStyle15
        Me.DS_SITUACAO.HeaderText = "Sit."
        Me.DS_SITUACAO.Name = "DS_SITUACAO"
        Me.DS_SITUACAO.ReadOnly = True
        Me.DS_SITUACAO.Width = 35
        '
        'VL_RECEBIDO
        '
        Me.VL_RECEBIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_RECEBIDO.DataPropertyName = "VL_RECEBIDO"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "N2"
        Me.VL_RECEBIDO.DefaultCellStyle = DataGridViewCellStyle16
        Me.VL_RECEBIDO.HeaderText = "Vl. Recebido"
        Me.VL_RECEBIDO.Name = "VL_RECEBIDO"
        Me.VL_RECEBIDO.ReadOnly = True
        Me.VL_RECEBIDO.Width = 90
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "N2"
        Me.VL_DESCONTO.DefaultCellStyle = DataGridViewCellStyle17
        Me.VL_DESCONTO.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.ReadOnly = True
        Me.VL_DESCONTO.Visible = False
        Me.VL_DESCONTO.Width = 75
        '
        'VL_JURO
        '
        Me.VL_JURO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_JURO.DataPropertyName = "VL_JURO"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N2"
        DataGridViewCellStyle18.NullValue = Nothing
        Me.VL_JURO.DefaultCellStyle = DataGridViewCellStyle18
        Me.VL_JURO.HeaderText = "Juros"
        Me.VL_JURO.Name = "VL_JURO"
        Me.VL_JURO.ReadOnly = True
        Me.VL_JURO.Visible = False
        Me.VL_JURO.Width = 75
        '
        'DT_PAGAMENTO_CR
        '
        Me.DT_PAGAMENTO_CR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_PAGAMENTO_CR.DataPropertyName = "DT_PAGAMENTO"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_PAGAMENTO_CR.DefaultCellStyle = DataGridViewCellStyle19
        Me.DT_PAGAMENTO_CR.HeaderText = "Dt. Receb."
        Me.DT_PAGAMENTO_CR.Name = "DT_PAGAMENTO_CR"
        Me.DT_PAGAMENTO_CR.ReadOnly = True
        '
        'VL_SALDO
        '
        Me.VL_SALDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_SALDO.DataPropertyName = "VL_SALDO"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "N2"
        DataGridViewCellStyle20.NullValue = Nothing
        Me.VL_SALDO.DefaultCellStyle = DataGridViewCellStyle20
        Me.VL_SALDO.HeaderText = "Vl. Saldo"
        Me.VL_SALDO.Name = "VL_SALDO"
        Me.VL_SALDO.ReadOnly = True
        '
        'VL_JUROS_MENSAL
        '
        Me.VL_JUROS_MENSAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_JUROS_MENSAL.DataPropertyName = "VL_JUROS_MENSAL"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Format = "N2"
        DataGridViewCellStyle21.NullValue = "0"
        Me.VL_JUROS_MENSAL.DefaultCellStyle = DataGridViewCellStyle21
        Me.VL_JUROS_MENSAL.HeaderText = "Juros Mensal"
        Me.VL_JUROS_MENSAL.Name = "VL_JUROS_MENSAL"
        Me.VL_JUROS_MENSAL.ReadOnly = True
        Me.VL_JUROS_MENSAL.Visible = False
        Me.VL_JUROS_MENSAL.Width = 90
        '
        'VL_MULTA_MENSAL
        '
        Me.VL_MULTA_MENSAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_MULTA_MENSAL.DataPropertyName = "VL_MULTA_MENSAL"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "N2"
        DataGridViewCellStyle22.NullValue = "0"
        Me.VL_MULTA_MENSAL.DefaultCellStyle = DataGridViewCellStyle22
        Me.VL_MULTA_MENSAL.HeaderText = "Multa"
        Me.VL_MULTA_MENSAL.Name = "VL_MULTA_MENSAL"
        Me.VL_MULTA_MENSAL.ReadOnly = True
        Me.VL_MULTA_MENSAL.Visible = False
        Me.VL_MULTA_MENSAL.Width = 90
        '
        'VL_SALDO_JUROS
        '
        Me.VL_SALDO_JUROS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_SALDO_JUROS.DataPropertyName = "VL_SALDO_JUROS"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "N2"
        DataGridViewCellStyle23.NullValue = "0"
        Me.VL_SALDO_JUROS.DefaultCellStyle = DataGridViewCellStyle23
        Me.VL_SALDO_JUROS.HeaderText = "Saldo Total"
        Me.VL_SALDO_JUROS.Name = "VL_SALDO_JUROS"
        Me.VL_SALDO_JUROS.ReadOnly = True
        Me.VL_SALDO_JUROS.Visible = False
        Me.VL_SALDO_JUROS.Width = 90
        '
        'X_MOVIMENTA_LIMITE_CREDITO
        '
        Me.X_MOVIMENTA_LIMITE_CREDITO.DataPropertyName = "X_MOVIMENTA_LIMITE_CREDITO"
        Me.X_MOVIMENTA_LIMITE_CREDITO.HeaderText = "X_MOVIMENTA_LIMITE_CREDITO"
        Me.X_MOVIMENTA_LIMITE_CREDITO.Name = "X_MOVIMENTA_LIMITE_CREDITO"
        Me.X_MOVIMENTA_LIMITE_CREDITO.Visible = False
        Me.X_MOVIMENTA_LIMITE_CREDITO.Width = 216
        '
        'CD_NOTA_FATURAMENTO
        '
        Me.CD_NOTA_FATURAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_NOTA_FATURAMENTO.DataPropertyName = "CD_NOTA_FATURAMENTO"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_NOTA_FATURAMENTO.DefaultCellStyle = DataGridViewCellStyle24
        Me.CD_NOTA_FATURAMENTO.HeaderText = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Name = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Visible = False
        Me.CD_NOTA_FATURAMENTO.Width = 174
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.ReadOnly = True
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 67
        '
        'CD_ID_BAIXA
        '
        Me.CD_ID_BAIXA.DataPropertyName = "CD_ID_BAIXA"
        Me.CD_ID_BAIXA.HeaderText = "CD_ID_BAIXA"
        Me.CD_ID_BAIXA.Name = "CD_ID_BAIXA"
        Me.CD_ID_BAIXA.Visible = False
        Me.CD_ID_BAIXA.Width = 109
        '
        'CD_ITEM
        '
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        Me.CD_ITEM.HeaderText = "CD_ITEM"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Visible = False
        Me.CD_ITEM.Width = 82
        '
        'Menu_Agenda
        '
        Me.Menu_Agenda.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_AnotacoesNaAgenda, Me.mnu_NovaAnotacaoNaAgenda})
        Me.Menu_Agenda.Name = "Menu_Agenda"
        Me.Menu_Agenda.Size = New System.Drawing.Size(217, 48)
        '
        'mnu_AnotacoesNaAgenda
        '
        Me.mnu_AnotacoesNaAgenda.Name = "mnu_AnotacoesNaAgenda"
        Me.mnu_AnotacoesNaAgenda.Size = New System.Drawing.Size(216, 22)
        Me.mnu_AnotacoesNaAgenda.Text = "Anotações na Agenda"
        '
        'mnu_NovaAnotacaoNaAgenda
        '
        Me.mnu_NovaAnotacaoNaAgenda.Name = "mnu_NovaAnotacaoNaAgenda"
        Me.mnu_NovaAnotacaoNaAgenda.Size = New System.Drawing.Size(216, 22)
        Me.mnu_NovaAnotacaoNaAgenda.Text = "Nova Anotação na Agenda"
        '
        'pnl_Valores
        '
        Me.pnl_Valores.Controls.Add(Me.Label26)
        Me.pnl_Valores.Controls.Add(Me.Label23)
        Me.pnl_Valores.Controls.Add(Me.lbl_VlSaldo_Total_Selecionado)
        Me.pnl_Valores.Controls.Add(Me.lbl_VlJuros_Selecionado)
        Me.pnl_Valores.Controls.Add(Me.Label27)
        Me.pnl_Valores.Controls.Add(Me.Label22)
        Me.pnl_Valores.Controls.Add(Me.lbl_VlSaldo_Selecionado)
        Me.pnl_Valores.Controls.Add(Me.lbl_VlMulta_Selecionado)
        Me.pnl_Valores.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Valores.Location = New System.Drawing.Point(0, 487)
        Me.pnl_Valores.Name = "pnl_Valores"
        Me.pnl_Valores.Size = New System.Drawing.Size(1075, 26)
        Me.pnl_Valores.TabIndex = 218
        '
        'Label26
        '
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(876, 5)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(86, 13)
        Me.Label26.TabIndex = 206
        Me.Label26.Text = "Vl. Saldo Total"
        '
        'Label23
        '
        Me.Label23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(543, 5)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(54, 13)
        Me.Label23.TabIndex = 204
        Me.Label23.Text = "Vl. Juros"
        '
        'lbl_VlSaldo_Total_Selecionado
        '
        Me.lbl_VlSaldo_Total_Selecionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlSaldo_Total_Selecionado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlSaldo_Total_Selecionado.Location = New System.Drawing.Point(968, 5)
        Me.lbl_VlSaldo_Total_Selecionado.Name = "lbl_VlSaldo_Total_Selecionado"
        Me.lbl_VlSaldo_Total_Selecionado.Size = New System.Drawing.Size(100, 13)
        Me.lbl_VlSaldo_Total_Selecionado.TabIndex = 205
        Me.lbl_VlSaldo_Total_Selecionado.Text = "0,00"
        Me.lbl_VlSaldo_Total_Selecionado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_VlJuros_Selecionado
        '
        Me.lbl_VlJuros_Selecionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlJuros_Selecionado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlJuros_Selecionado.Location = New System.Drawing.Point(603, 5)
        Me.lbl_VlJuros_Selecionado.Name = "lbl_VlJuros_Selecionado"
        Me.lbl_VlJuros_Selecionado.Size = New System.Drawing.Size(100, 13)
        Me.lbl_VlJuros_Selecionado.TabIndex = 203
        Me.lbl_VlJuros_Selecionado.Text = "0,00"
        Me.lbl_VlJuros_Selecionado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(709, 5)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(55, 13)
        Me.Label27.TabIndex = 211
        Me.Label27.Text = "Vl. Multa"
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(377, 5)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(54, 13)
        Me.Label22.TabIndex = 107
        Me.Label22.Text = "Vl. Saldo"
        '
        'lbl_VlSaldo_Selecionado
        '
        Me.lbl_VlSaldo_Selecionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlSaldo_Selecionado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlSaldo_Selecionado.Location = New System.Drawing.Point(437, 5)
        Me.lbl_VlSaldo_Selecionado.Name = "lbl_VlSaldo_Selecionado"
        Me.lbl_VlSaldo_Selecionado.Size = New System.Drawing.Size(100, 13)
        Me.lbl_VlSaldo_Selecionado.TabIndex = 106
        Me.lbl_VlSaldo_Selecionado.Text = "0,00"
        Me.lbl_VlSaldo_Selecionado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_VlMulta_Selecionado
        '
        Me.lbl_VlMulta_Selecionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlMulta_Selecionado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlMulta_Selecionado.Location = New System.Drawing.Point(770, 5)
        Me.lbl_VlMulta_Selecionado.Name = "lbl_VlMulta_Selecionado"
        Me.lbl_VlMulta_Selecionado.Size = New System.Drawing.Size(100, 13)
        Me.lbl_VlMulta_Selecionado.TabIndex = 210
        Me.lbl_VlMulta_Selecionado.Text = "0,00"
        Me.lbl_VlMulta_Selecionado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frm_Financeiro_Baixa_Titulos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1075, 646)
        Me.Controls.Add(Me.pnl_Valores)
        Me.Controls.Add(Me.pnl_Titulos)
        Me.Controls.Add(Me.gb_Filtro)
        Me.Controls.Add(Me.nav_Bar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Financeiro_Baixa_Titulos"
        Me.Tag = "2"
        Me.Text = "Baixa de Títulos"
        CType(Me.nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nav_Bar.ResumeLayout(False)
        Me.nav_Bar.PerformLayout()
        Me.gb_Filtro.ResumeLayout(False)
        Me.gb_Filtro.PerformLayout()
        Me.gb_Situacao_Titulo.ResumeLayout(False)
        Me.gb_Situacao_Titulo.PerformLayout()
        Me.gb_BaixaColetiva.ResumeLayout(False)
        Me.gb_BaixaColetiva.PerformLayout()
        Me.grb_Visualizar.ResumeLayout(False)
        Me.grb_Visualizar.PerformLayout()
        Me.pnl_Titulos.ResumeLayout(False)
        Me.tab_Titulos.ResumeLayout(False)
        Me.tab_Contas_AReceber.ResumeLayout(False)
        CType(Me.dgv_Contas_AReceber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Menu_Agenda.ResumeLayout(False)
        Me.pnl_Valores.ResumeLayout(False)
        Me.pnl_Valores.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
