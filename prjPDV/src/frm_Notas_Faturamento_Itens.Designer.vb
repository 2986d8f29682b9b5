Partial Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Notas_Faturamento_Itens))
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
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Excluir_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Excluir_Multiplos = New System.Windows.Forms.ToolStripMenuItem()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Detalhamento_Comissoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_NumerosDeSerie = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Informacao_Adicional = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Controle_Exportacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Atualizar_Natureza_Estoque = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_VerificarEstoque_Itens_NF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Lancamento = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_Documento = New System.Windows.Forms.TextBox()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Cliente = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.txt_Aliquota_ICMS = New System.Windows.Forms.TextBox()
        Me.lab_Aliquota_ICMS = New System.Windows.Forms.Label()
        Me.lab_Motivo_VlUnitario = New System.Windows.Forms.Label()
        Me.txt_Motivo_VlUnitario = New System.Windows.Forms.TextBox()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lbl_Lote = New System.Windows.Forms.Label()
        Me.btn_Lote = New System.Windows.Forms.Button()
        Me.txt_Lote = New System.Windows.Forms.TextBox()
        Me.lab_Quantidade_Entregue = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade_Entregue = New System.Windows.Forms.TextBox()
        Me.btn_TabelaPreco = New System.Windows.Forms.Button()
        Me.txt_PrComissao = New System.Windows.Forms.TextBox()
        Me.lab_PrComissao = New System.Windows.Forms.Label()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.txt_PrReducao = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_AliquotaIPI = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_VlUnitario = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lbl_CME = New System.Windows.Forms.Label()
        Me.btn_CME = New System.Windows.Forms.Button()
        Me.txt_CME = New System.Windows.Forms.TextBox()
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.btn_Produto = New System.Windows.Forms.Button()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.lay_Obs = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txt_NrFCI = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_Obra = New System.Windows.Forms.TextBox()
        Me.btn_Obra = New System.Windows.Forms.Button()
        Me.lbl_Obra = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lay_Entidade_Venda_Ordem = New System.Windows.Forms.Panel()
        Me.txt_Entidade_Venda_Ordem = New System.Windows.Forms.TextBox()
        Me.btn_Entidade_Venda_Ordem = New System.Windows.Forms.Button()
        Me.lbl_Entidade_Venda_Ordem = New System.Windows.Forms.Label()
        Me.lab_Entidade_Venda_Ordem = New System.Windows.Forms.Label()
        Me.lay_Almoxarifado = New System.Windows.Forms.Panel()
        Me.txt_Almoxarifado = New System.Windows.Forms.TextBox()
        Me.lab_Almoxarifado = New System.Windows.Forms.Label()
        Me.btn_Almoxarifado = New System.Windows.Forms.Button()
        Me.lbl_Almoxarifado = New System.Windows.Forms.Label()
        Me.lay_Lote = New System.Windows.Forms.Panel()
        Me.lkb_Lote = New System.Windows.Forms.Label()
        Me.lay_PrDesconto = New System.Windows.Forms.Panel()
        Me.lbl_Desconto_especial = New System.Windows.Forms.Label()
        Me.lbl_PrDesconto_Cascata = New System.Windows.Forms.Label()
        Me.lay_VlDesconto = New System.Windows.Forms.Panel()
        Me.lay_PrComissao = New System.Windows.Forms.Panel()
        Me.lay_PrReducao_ST = New System.Windows.Forms.Panel()
        Me.txt_PrReducaoST = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lay_PrReducao = New System.Windows.Forms.Panel()
        Me.lay_AliquotaIPI = New System.Windows.Forms.Panel()
        Me.lay_PrMargem_ST = New System.Windows.Forms.Panel()
        Me.txt_PrMargem_ST = New System.Windows.Forms.TextBox()
        Me.lab_PrMargem_ST = New System.Windows.Forms.Label()
        Me.lay_AliquotaICMS_ST = New System.Windows.Forms.Panel()
        Me.txt_AliquotaICMS_ST = New System.Windows.Forms.TextBox()
        Me.lab_AliquotaICMS_ST = New System.Windows.Forms.Label()
        Me.lay_Aliquota_ICMS = New System.Windows.Forms.Panel()
        Me.lay_VlTotal_Moeda = New System.Windows.Forms.Panel()
        Me.ed_VlTotal_Moeda = New System.Windows.Forms.TextBox()
        Me.lab_VlTotal_Moeda = New System.Windows.Forms.Label()
        Me.lay_VlTotal = New System.Windows.Forms.Panel()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.lbl_Tabela_Preco_Nome = New System.Windows.Forms.Label()
        Me.lay_VlUnitario = New System.Windows.Forms.Panel()
        Me.lay_VlUnitario_Moeda = New System.Windows.Forms.Panel()
        Me.txt_VlUnitario_Moeda = New System.Windows.Forms.TextBox()
        Me.lab_VlUnitario_Moeda = New System.Windows.Forms.Label()
        Me.lay_Quantidade = New System.Windows.Forms.Panel()
        Me.lbl_NrQuantidade_Convertida = New System.Windows.Forms.Label()
        Me.lbl_VlUnitario_Convertido = New System.Windows.Forms.Label()
        Me.lay_Vendedor = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lay_CME = New System.Windows.Forms.Panel()
        Me.lkb_CME = New System.Windows.Forms.Label()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lay_Item = New System.Windows.Forms.Panel()
        Me.lbl_Estoque = New System.Windows.Forms.Label()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Liquido = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Desconto = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Cofins = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_PIS = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Produtos = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_IPI = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_ICMSSubst = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_ICMS = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ed_TotalVlBase_ICMSSubst = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ed_TotalVlBase_ICMS = New System.Windows.Forms.TextBox()
        Me.ed_TotalQuantidade = New System.Windows.Forms.TextBox()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UNIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CFOP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_EXTENSAO_CONTABIL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SITTRIBUTARIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_NCM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CONTA_CTB = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_RATEADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ISENTAS_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_OUTRAS_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIQUIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_LOTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ALMOXARIFADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.lay_Obs.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.lay_Entidade_Venda_Ordem.SuspendLayout()
        Me.lay_Almoxarifado.SuspendLayout()
        Me.lay_Lote.SuspendLayout()
        Me.lay_PrDesconto.SuspendLayout()
        Me.lay_VlDesconto.SuspendLayout()
        Me.lay_PrComissao.SuspendLayout()
        Me.lay_PrReducao_ST.SuspendLayout()
        Me.lay_PrReducao.SuspendLayout()
        Me.lay_AliquotaIPI.SuspendLayout()
        Me.lay_PrMargem_ST.SuspendLayout()
        Me.lay_AliquotaICMS_ST.SuspendLayout()
        Me.lay_Aliquota_ICMS.SuspendLayout()
        Me.lay_VlTotal_Moeda.SuspendLayout()
        Me.lay_VlTotal.SuspendLayout()
        Me.lay_VlUnitario.SuspendLayout()
        Me.lay_VlUnitario_Moeda.SuspendLayout()
        Me.lay_Quantidade.SuspendLayout()
        Me.lay_Vendedor.SuspendLayout()
        Me.lay_CME.SuspendLayout()
        Me.lay_Produto.SuspendLayout()
        Me.lay_Item.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.btn_Detalhamento, Me.btn_Sair, Me.Loading, Me.btn_Historico_Alteracoes, Me.separador4, Me.btn_VerificarEstoque_Itens_NF})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1348, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Editar
        '
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Excluir
        '
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Excluir_Item, Me.btn_Excluir_Multiplos})
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Excluir_Item
        '
        Me.btn_Excluir_Item.Name = "btn_Excluir_Item"
        Me.btn_Excluir_Item.Size = New System.Drawing.Size(186, 22)
        Me.btn_Excluir_Item.Text = "Excluir"
        '
        'btn_Excluir_Multiplos
        '
        Me.btn_Excluir_Multiplos.Name = "btn_Excluir_Multiplos"
        Me.btn_Excluir_Multiplos.Size = New System.Drawing.Size(186, 22)
        Me.btn_Excluir_Multiplos.Text = "Exlcuir Múltplos Itens"
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        '
        'separador2
        '
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Salvar
        '
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        '
        'separador3
        '
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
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
        'btn_Detalhamento
        '
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Detalhamento_Comissoes, Me.btn_NumerosDeSerie, Me.btn_Detalhamento_Informacao_Adicional, Me.btn_Detalhamento_Controle_Exportacao, Me.ToolStripMenuItem1, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto, Me.btn_Atualizar_Natureza_Estoque})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Detalhamento_Comissoes
        '
        Me.btn_Detalhamento_Comissoes.Name = "btn_Detalhamento_Comissoes"
        Me.btn_Detalhamento_Comissoes.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Comissoes.Text = "Comissões"
        '
        'btn_NumerosDeSerie
        '
        Me.btn_NumerosDeSerie.Name = "btn_NumerosDeSerie"
        Me.btn_NumerosDeSerie.Size = New System.Drawing.Size(467, 22)
        Me.btn_NumerosDeSerie.Text = "Números de Série"
        '
        'btn_Detalhamento_Informacao_Adicional
        '
        Me.btn_Detalhamento_Informacao_Adicional.Name = "btn_Detalhamento_Informacao_Adicional"
        Me.btn_Detalhamento_Informacao_Adicional.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Informacao_Adicional.Text = "Informações Adicionais"
        Me.btn_Detalhamento_Informacao_Adicional.Visible = False
        '
        'btn_Detalhamento_Controle_Exportacao
        '
        Me.btn_Detalhamento_Controle_Exportacao.Name = "btn_Detalhamento_Controle_Exportacao"
        Me.btn_Detalhamento_Controle_Exportacao.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Controle_Exportacao.Text = "Controle de Exportação por Item"
        Me.btn_Detalhamento_Controle_Exportacao.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(464, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Text = "Atualizar Valor Unitário com Base no Custo Médio do Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Text = "Atualizar Valor Unitário com Base no Valor de Venda Cadastro Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto.Size = New System.Drawing.Size(467, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto.Text = "Atualizar Valor Unitário com Base no Valor de Venda Dois Cadastro Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto.Visible = False
        '
        'btn_Atualizar_Natureza_Estoque
        '
        Me.btn_Atualizar_Natureza_Estoque.Name = "btn_Atualizar_Natureza_Estoque"
        Me.btn_Atualizar_Natureza_Estoque.Size = New System.Drawing.Size(467, 22)
        Me.btn_Atualizar_Natureza_Estoque.Text = "Atualizar Naturezas de Estoque dos Itens"
        Me.btn_Atualizar_Natureza_Estoque.Visible = False
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'Loading
        '
        Me.Loading.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Loading.LoadingCircleControl.AccessibleName = "Loading"
        Me.Loading.LoadingCircleControl.Active = False
        Me.Loading.LoadingCircleControl.Color = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Loading.LoadingCircleControl.InnerCircleRadius = 8
        Me.Loading.LoadingCircleControl.Location = New System.Drawing.Point(0, 0)
        Me.Loading.LoadingCircleControl.Name = "Loading"
        Me.Loading.LoadingCircleControl.NumberSpoke = 24
        Me.Loading.LoadingCircleControl.OuterCircleRadius = 9
        Me.Loading.LoadingCircleControl.RotationSpeed = 100
        Me.Loading.LoadingCircleControl.Size = New System.Drawing.Size(26, 22)
        Me.Loading.LoadingCircleControl.SpokeThickness = 4
        Me.Loading.LoadingCircleControl.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.IE7
        Me.Loading.LoadingCircleControl.TabIndex = 1
        Me.Loading.LoadingCircleControl.Text = "Aguarde Carregando..."
        Me.Loading.LoadingCircleControl.Visible = False
        Me.Loading.Name = "Loading"
        Me.Loading.Size = New System.Drawing.Size(26, 22)
        Me.Loading.Text = "Aguarde Carregando..."
        Me.Loading.Visible = False
        '
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        Me.separador4.Visible = False
        '
        'btn_VerificarEstoque_Itens_NF
        '
        Me.btn_VerificarEstoque_Itens_NF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_VerificarEstoque_Itens_NF.Image = CType(resources.GetObject("btn_VerificarEstoque_Itens_NF.Image"), System.Drawing.Image)
        Me.btn_VerificarEstoque_Itens_NF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_VerificarEstoque_Itens_NF.Name = "btn_VerificarEstoque_Itens_NF"
        Me.btn_VerificarEstoque_Itens_NF.Size = New System.Drawing.Size(23, 22)
        Me.btn_VerificarEstoque_Itens_NF.Text = "Verificar Estoque Itens NF"
        Me.btn_VerificarEstoque_Itens_NF.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Lancamento)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.ed_Documento)
        Me.GroupBox1.Controls.Add(Me.lbl_Cliente)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Cliente)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1348, 66)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(208, 20)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 68
        Me.lbl_ID.Text = "00000"
        '
        'ed_Lancamento
        '
        Me.ed_Lancamento.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Lancamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Lancamento.Location = New System.Drawing.Point(144, 16)
        Me.ed_Lancamento.Name = "ed_Lancamento"
        Me.ed_Lancamento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Lancamento.TabIndex = 0
        Me.ed_Lancamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(266, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "Documento Fiscal"
        '
        'ed_Documento
        '
        Me.ed_Documento.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Documento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Documento.Location = New System.Drawing.Point(389, 16)
        Me.ed_Documento.Name = "ed_Documento"
        Me.ed_Documento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Documento.TabIndex = 2
        Me.ed_Documento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(208, 44)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Cliente.TabIndex = 55
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(81, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Cliente"
        '
        'ed_Cliente
        '
        Me.ed_Cliente.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Cliente.Location = New System.Drawing.Point(144, 40)
        Me.ed_Cliente.Name = "ed_Cliente"
        Me.ed_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.ed_Cliente.TabIndex = 1
        Me.ed_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(50, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(60, 7)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(66, 13)
        Me.Label30.TabIndex = 125
        Me.Label30.Tag = "tag_prdesconto"
        Me.Label30.Text = "% Desconto"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(144, 3)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 24
        Me.txt_PrDesconto.Tag = "tag_prdesconto"
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(47, 7)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(79, 13)
        Me.Label31.TabIndex = 124
        Me.Label31.Tag = "tag_vldesconto"
        Me.Label31.Text = "Valor Desconto"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(144, 3)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 23
        Me.txt_VlDesconto.Tag = "tag_vldesconto"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_Aliquota_ICMS
        '
        Me.txt_Aliquota_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Aliquota_ICMS.Location = New System.Drawing.Point(144, 3)
        Me.txt_Aliquota_ICMS.Name = "txt_Aliquota_ICMS"
        Me.txt_Aliquota_ICMS.Size = New System.Drawing.Size(86, 21)
        Me.txt_Aliquota_ICMS.TabIndex = 16
        Me.txt_Aliquota_ICMS.Tag = "tag_aliquota_icms"
        Me.txt_Aliquota_ICMS.Text = "0,00"
        Me.txt_Aliquota_ICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_Aliquota_ICMS
        '
        Me.lab_Aliquota_ICMS.AutoSize = True
        Me.lab_Aliquota_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Aliquota_ICMS.Location = New System.Drawing.Point(52, 7)
        Me.lab_Aliquota_ICMS.Name = "lab_Aliquota_ICMS"
        Me.lab_Aliquota_ICMS.Size = New System.Drawing.Size(74, 13)
        Me.lab_Aliquota_ICMS.TabIndex = 111
        Me.lab_Aliquota_ICMS.Tag = "tag_aliquota_icms"
        Me.lab_Aliquota_ICMS.Text = "Alíquota ICMS"
        '
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(299, 7)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(49, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 109
        Me.lab_Motivo_VlUnitario.Text = "Motivo "
        Me.lab_Motivo_VlUnitario.Visible = False
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(361, 3)
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(446, 21)
        Me.txt_Motivo_VlUnitario.TabIndex = 13
        Me.txt_Motivo_VlUnitario.Visible = False
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(144, 3)
        Me.txt_OBS.MaxLength = 600
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Size = New System.Drawing.Size(613, 46)
        Me.txt_OBS.TabIndex = 31
        Me.txt_OBS.Tag = "tag_obs"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(56, 3)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 13)
        Me.Label24.TabIndex = 107
        Me.Label24.Tag = "tag_obs"
        Me.Label24.Text = "Observações"
        '
        'lbl_Lote
        '
        Me.lbl_Lote.AutoSize = True
        Me.lbl_Lote.Enabled = False
        Me.lbl_Lote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Lote.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Lote.Name = "lbl_Lote"
        Me.lbl_Lote.Size = New System.Drawing.Size(34, 13)
        Me.lbl_Lote.TabIndex = 105
        Me.lbl_Lote.Text = "LOTE"
        '
        'btn_Lote
        '
        Me.btn_Lote.Enabled = False
        Me.btn_Lote.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Lote.Location = New System.Drawing.Point(204, 2)
        Me.btn_Lote.Name = "btn_Lote"
        Me.btn_Lote.Size = New System.Drawing.Size(25, 23)
        Me.btn_Lote.TabIndex = 26
        Me.btn_Lote.TabStop = False
        Me.btn_Lote.Tag = "tag_lote"
        Me.btn_Lote.Text = "..."
        Me.btn_Lote.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Lote.UseVisualStyleBackColor = True
        '
        'txt_Lote
        '
        Me.txt_Lote.Enabled = False
        Me.txt_Lote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lote.Location = New System.Drawing.Point(144, 3)
        Me.txt_Lote.Name = "txt_Lote"
        Me.txt_Lote.Size = New System.Drawing.Size(60, 21)
        Me.txt_Lote.TabIndex = 25
        Me.txt_Lote.Tag = "tag_lote"
        Me.txt_Lote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Quantidade_Entregue
        '
        Me.lab_Quantidade_Entregue.AutoSize = True
        Me.lab_Quantidade_Entregue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Quantidade_Entregue.Location = New System.Drawing.Point(287, 7)
        Me.lab_Quantidade_Entregue.Name = "lab_Quantidade_Entregue"
        Me.lab_Quantidade_Entregue.Size = New System.Drawing.Size(61, 13)
        Me.lab_Quantidade_Entregue.TabIndex = 90
        Me.lab_Quantidade_Entregue.Text = " Entregue"
        '
        'txt_NrQuantidade_Entregue
        '
        Me.txt_NrQuantidade_Entregue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade_Entregue.Location = New System.Drawing.Point(361, 3)
        Me.txt_NrQuantidade_Entregue.Name = "txt_NrQuantidade_Entregue"
        Me.txt_NrQuantidade_Entregue.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade_Entregue.TabIndex = 9
        Me.txt_NrQuantidade_Entregue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_TabelaPreco
        '
        Me.btn_TabelaPreco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaPreco.Location = New System.Drawing.Point(231, 2)
        Me.btn_TabelaPreco.Name = "btn_TabelaPreco"
        Me.btn_TabelaPreco.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaPreco.TabIndex = 12
        Me.btn_TabelaPreco.Text = "..."
        Me.btn_TabelaPreco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaPreco.UseVisualStyleBackColor = True
        '
        'txt_PrComissao
        '
        Me.txt_PrComissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrComissao.Location = New System.Drawing.Point(144, 3)
        Me.txt_PrComissao.Name = "txt_PrComissao"
        Me.txt_PrComissao.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrComissao.TabIndex = 22
        Me.txt_PrComissao.Tag = "tag_prcomissao"
        Me.txt_PrComissao.Text = "0,00"
        Me.txt_PrComissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_PrComissao
        '
        Me.lab_PrComissao.AutoSize = True
        Me.lab_PrComissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrComissao.Location = New System.Drawing.Point(60, 7)
        Me.lab_PrComissao.Name = "lab_PrComissao"
        Me.lab_PrComissao.Size = New System.Drawing.Size(66, 13)
        Me.lab_PrComissao.TabIndex = 87
        Me.lab_PrComissao.Tag = "tag_prcomissao"
        Me.lab_PrComissao.Text = "% Comissão"
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(61, 13)
        Me.lbl_Unidade.TabIndex = 85
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Vendedor.TabIndex = 84
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(204, 2)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(25, 23)
        Me.btn_Vendedor.TabIndex = 7
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(144, 3)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 6
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_PrReducao
        '
        Me.txt_PrReducao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrReducao.Location = New System.Drawing.Point(144, 3)
        Me.txt_PrReducao.Name = "txt_PrReducao"
        Me.txt_PrReducao.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrReducao.TabIndex = 20
        Me.txt_PrReducao.Tag = "tag_prreducao"
        Me.txt_PrReducao.Text = "0,0000"
        Me.txt_PrReducao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(63, 7)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(63, 13)
        Me.Label16.TabIndex = 72
        Me.Label16.Tag = "tag_prreducao"
        Me.Label16.Text = "% Redução"
        '
        'txt_AliquotaIPI
        '
        Me.txt_AliquotaIPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AliquotaIPI.Location = New System.Drawing.Point(144, 3)
        Me.txt_AliquotaIPI.Name = "txt_AliquotaIPI"
        Me.txt_AliquotaIPI.Size = New System.Drawing.Size(86, 21)
        Me.txt_AliquotaIPI.TabIndex = 19
        Me.txt_AliquotaIPI.Tag = "tag_aliquota_ipi"
        Me.txt_AliquotaIPI.Text = "0,00"
        Me.txt_AliquotaIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(63, 7)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 70
        Me.Label15.Tag = "tag_aliquota_ipi"
        Me.Label15.Text = "Aliquota IPI"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(144, 3)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal.TabIndex = 14
        Me.ed_VlTotal.Text = "0,00"
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(43, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Vl. Total Item"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(58, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Vl. Unitário"
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.Location = New System.Drawing.Point(144, 3)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario.TabIndex = 11
        Me.txt_VlUnitario.Text = "0,00"
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(54, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Quantidade"
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(144, 3)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 8
        Me.txt_NrQuantidade.Text = "0,00"
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_CME
        '
        Me.lbl_CME.AutoSize = True
        Me.lbl_CME.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CME.Location = New System.Drawing.Point(231, 7)
        Me.lbl_CME.Name = "lbl_CME"
        Me.lbl_CME.Size = New System.Drawing.Size(30, 13)
        Me.lbl_CME.TabIndex = 55
        Me.lbl_CME.Text = "CME"
        '
        'btn_CME
        '
        Me.btn_CME.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_CME.Location = New System.Drawing.Point(204, 2)
        Me.btn_CME.Name = "btn_CME"
        Me.btn_CME.Size = New System.Drawing.Size(25, 23)
        Me.btn_CME.TabIndex = 5
        Me.btn_CME.Text = "..."
        Me.btn_CME.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_CME.UseVisualStyleBackColor = True
        '
        'txt_CME
        '
        Me.txt_CME.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CME.Location = New System.Drawing.Point(144, 3)
        Me.txt_CME.Name = "txt_CME"
        Me.txt_CME.Size = New System.Drawing.Size(60, 21)
        Me.txt_CME.TabIndex = 4
        Me.txt_CME.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Produto
        '
        Me.lbl_Produto.AutoSize = True
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(61, 13)
        Me.lbl_Produto.TabIndex = 53
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(204, 2)
        Me.btn_Produto.Name = "btn_Produto"
        Me.btn_Produto.Size = New System.Drawing.Size(25, 23)
        Me.btn_Produto.TabIndex = 3
        Me.btn_Produto.Text = "..."
        Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Produto.UseVisualStyleBackColor = True
        '
        'txt_Produto
        '
        Me.txt_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(144, 3)
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
        Me.txt_Produto.TabIndex = 2
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(144, 14)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 1
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(91, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Item"
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(500, 17)
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.pnl_Principal.Controls.Add(Me.lay_Obs)
        Me.pnl_Principal.Controls.Add(Me.Panel1)
        Me.pnl_Principal.Controls.Add(Me.Panel15)
        Me.pnl_Principal.Controls.Add(Me.lay_Entidade_Venda_Ordem)
        Me.pnl_Principal.Controls.Add(Me.lay_Almoxarifado)
        Me.pnl_Principal.Controls.Add(Me.lay_Lote)
        Me.pnl_Principal.Controls.Add(Me.lay_PrDesconto)
        Me.pnl_Principal.Controls.Add(Me.lay_VlDesconto)
        Me.pnl_Principal.Controls.Add(Me.lay_PrComissao)
        Me.pnl_Principal.Controls.Add(Me.lay_PrReducao_ST)
        Me.pnl_Principal.Controls.Add(Me.lay_PrReducao)
        Me.pnl_Principal.Controls.Add(Me.lay_AliquotaIPI)
        Me.pnl_Principal.Controls.Add(Me.lay_PrMargem_ST)
        Me.pnl_Principal.Controls.Add(Me.lay_AliquotaICMS_ST)
        Me.pnl_Principal.Controls.Add(Me.lay_Aliquota_ICMS)
        Me.pnl_Principal.Controls.Add(Me.lay_VlTotal_Moeda)
        Me.pnl_Principal.Controls.Add(Me.lay_VlTotal)
        Me.pnl_Principal.Controls.Add(Me.lay_VlUnitario)
        Me.pnl_Principal.Controls.Add(Me.lay_VlUnitario_Moeda)
        Me.pnl_Principal.Controls.Add(Me.lay_Quantidade)
        Me.pnl_Principal.Controls.Add(Me.lay_Vendedor)
        Me.pnl_Principal.Controls.Add(Me.lay_CME)
        Me.pnl_Principal.Controls.Add(Me.lay_Produto)
        Me.pnl_Principal.Controls.Add(Me.lay_Item)
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Controls.Add(Me.Label33)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 91)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1348, 360)
        Me.pnl_Principal.TabIndex = 2
        '
        'lay_Obs
        '
        Me.lay_Obs.Controls.Add(Me.txt_OBS)
        Me.lay_Obs.Controls.Add(Me.Label24)
        Me.lay_Obs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Obs.Location = New System.Drawing.Point(0, 598)
        Me.lay_Obs.Name = "lay_Obs"
        Me.lay_Obs.Size = New System.Drawing.Size(1331, 52)
        Me.lay_Obs.TabIndex = 24
        Me.lay_Obs.Tag = "tag_obs"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txt_NrFCI)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 574)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1331, 24)
        Me.Panel1.TabIndex = 23
        Me.Panel1.Tag = "tag_NrFCI"
        '
        'txt_NrFCI
        '
        Me.txt_NrFCI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrFCI.Location = New System.Drawing.Point(144, 3)
        Me.txt_NrFCI.MaxLength = 36
        Me.txt_NrFCI.Name = "txt_NrFCI"
        Me.txt_NrFCI.Size = New System.Drawing.Size(305, 21)
        Me.txt_NrFCI.TabIndex = 207
        Me.txt_NrFCI.Tag = "tag_NrFCI"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(62, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 208
        Me.Label5.Tag = "tag_NrFCI"
        Me.Label5.Text = "Número FCI"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txt_Obra)
        Me.Panel15.Controls.Add(Me.btn_Obra)
        Me.Panel15.Controls.Add(Me.lbl_Obra)
        Me.Panel15.Controls.Add(Me.Label11)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 550)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1331, 24)
        Me.Panel15.TabIndex = 22
        Me.Panel15.Tag = "tag_Obra"
        '
        'txt_Obra
        '
        Me.txt_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Obra.Location = New System.Drawing.Point(144, 3)
        Me.txt_Obra.Name = "txt_Obra"
        Me.txt_Obra.Size = New System.Drawing.Size(60, 21)
        Me.txt_Obra.TabIndex = 31
        Me.txt_Obra.Tag = "tag_Obra"
        Me.txt_Obra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Obra
        '
        Me.btn_Obra.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Obra.Location = New System.Drawing.Point(204, 2)
        Me.btn_Obra.Name = "btn_Obra"
        Me.btn_Obra.Size = New System.Drawing.Size(25, 23)
        Me.btn_Obra.TabIndex = 32
        Me.btn_Obra.TabStop = False
        Me.btn_Obra.Tag = "tag_Obra"
        Me.btn_Obra.Text = "..."
        Me.btn_Obra.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Obra.UseVisualStyleBackColor = True
        '
        'lbl_Obra
        '
        Me.lbl_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Obra.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Obra.Name = "lbl_Obra"
        Me.lbl_Obra.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Obra.TabIndex = 267
        Me.lbl_Obra.Text = "OBRA"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(95, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 268
        Me.Label11.Tag = "tag_Obra"
        Me.Label11.Text = "Obra"
        '
        'lay_Entidade_Venda_Ordem
        '
        Me.lay_Entidade_Venda_Ordem.Controls.Add(Me.txt_Entidade_Venda_Ordem)
        Me.lay_Entidade_Venda_Ordem.Controls.Add(Me.btn_Entidade_Venda_Ordem)
        Me.lay_Entidade_Venda_Ordem.Controls.Add(Me.lbl_Entidade_Venda_Ordem)
        Me.lay_Entidade_Venda_Ordem.Controls.Add(Me.lab_Entidade_Venda_Ordem)
        Me.lay_Entidade_Venda_Ordem.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Entidade_Venda_Ordem.Location = New System.Drawing.Point(0, 526)
        Me.lay_Entidade_Venda_Ordem.Name = "lay_Entidade_Venda_Ordem"
        Me.lay_Entidade_Venda_Ordem.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Entidade_Venda_Ordem.TabIndex = 21
        Me.lay_Entidade_Venda_Ordem.Tag = "tag_entidade_venda_ordem"
        '
        'txt_Entidade_Venda_Ordem
        '
        Me.txt_Entidade_Venda_Ordem.Enabled = False
        Me.txt_Entidade_Venda_Ordem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade_Venda_Ordem.Location = New System.Drawing.Point(144, 3)
        Me.txt_Entidade_Venda_Ordem.Name = "txt_Entidade_Venda_Ordem"
        Me.txt_Entidade_Venda_Ordem.Size = New System.Drawing.Size(60, 21)
        Me.txt_Entidade_Venda_Ordem.TabIndex = 29
        Me.txt_Entidade_Venda_Ordem.Tag = "tag_entidade_venda_ordem"
        Me.txt_Entidade_Venda_Ordem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Entidade_Venda_Ordem
        '
        Me.btn_Entidade_Venda_Ordem.Enabled = False
        Me.btn_Entidade_Venda_Ordem.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Entidade_Venda_Ordem.Location = New System.Drawing.Point(204, 2)
        Me.btn_Entidade_Venda_Ordem.Name = "btn_Entidade_Venda_Ordem"
        Me.btn_Entidade_Venda_Ordem.Size = New System.Drawing.Size(25, 23)
        Me.btn_Entidade_Venda_Ordem.TabIndex = 30
        Me.btn_Entidade_Venda_Ordem.TabStop = False
        Me.btn_Entidade_Venda_Ordem.Tag = "tag_entidade_venda_ordem"
        Me.btn_Entidade_Venda_Ordem.Text = "..."
        Me.btn_Entidade_Venda_Ordem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Entidade_Venda_Ordem.UseVisualStyleBackColor = True
        '
        'lbl_Entidade_Venda_Ordem
        '
        Me.lbl_Entidade_Venda_Ordem.AutoSize = True
        Me.lbl_Entidade_Venda_Ordem.Enabled = False
        Me.lbl_Entidade_Venda_Ordem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Entidade_Venda_Ordem.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Entidade_Venda_Ordem.Name = "lbl_Entidade_Venda_Ordem"
        Me.lbl_Entidade_Venda_Ordem.Size = New System.Drawing.Size(144, 13)
        Me.lbl_Entidade_Venda_Ordem.TabIndex = 238
        Me.lbl_Entidade_Venda_Ordem.Text = "ENTIDADE VENDA ORDEM"
        '
        'lab_Entidade_Venda_Ordem
        '
        Me.lab_Entidade_Venda_Ordem.AutoSize = True
        Me.lab_Entidade_Venda_Ordem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Entidade_Venda_Ordem.Location = New System.Drawing.Point(9, 6)
        Me.lab_Entidade_Venda_Ordem.Name = "lab_Entidade_Venda_Ordem"
        Me.lab_Entidade_Venda_Ordem.Size = New System.Drawing.Size(117, 13)
        Me.lab_Entidade_Venda_Ordem.TabIndex = 239
        Me.lab_Entidade_Venda_Ordem.Tag = "tag_entidade_venda_ordem"
        Me.lab_Entidade_Venda_Ordem.Text = "Entidade Venda Ordem"
        '
        'lay_Almoxarifado
        '
        Me.lay_Almoxarifado.Controls.Add(Me.txt_Almoxarifado)
        Me.lay_Almoxarifado.Controls.Add(Me.lab_Almoxarifado)
        Me.lay_Almoxarifado.Controls.Add(Me.btn_Almoxarifado)
        Me.lay_Almoxarifado.Controls.Add(Me.lbl_Almoxarifado)
        Me.lay_Almoxarifado.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Almoxarifado.Location = New System.Drawing.Point(0, 502)
        Me.lay_Almoxarifado.Name = "lay_Almoxarifado"
        Me.lay_Almoxarifado.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Almoxarifado.TabIndex = 20
        Me.lay_Almoxarifado.Tag = "tag_Almoxarifado"
        '
        'txt_Almoxarifado
        '
        Me.txt_Almoxarifado.Enabled = False
        Me.txt_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Almoxarifado.Location = New System.Drawing.Point(144, 3)
        Me.txt_Almoxarifado.Name = "txt_Almoxarifado"
        Me.txt_Almoxarifado.Size = New System.Drawing.Size(60, 21)
        Me.txt_Almoxarifado.TabIndex = 27
        Me.txt_Almoxarifado.Tag = "tag_Almoxarifado"
        Me.txt_Almoxarifado.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Almoxarifado
        '
        Me.lab_Almoxarifado.AutoSize = True
        Me.lab_Almoxarifado.Enabled = False
        Me.lab_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Almoxarifado.Location = New System.Drawing.Point(56, 7)
        Me.lab_Almoxarifado.Name = "lab_Almoxarifado"
        Me.lab_Almoxarifado.Size = New System.Drawing.Size(70, 13)
        Me.lab_Almoxarifado.TabIndex = 265
        Me.lab_Almoxarifado.Tag = "tag_Almoxarifado"
        Me.lab_Almoxarifado.Text = "Almoxarifado"
        '
        'btn_Almoxarifado
        '
        Me.btn_Almoxarifado.Enabled = False
        Me.btn_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Almoxarifado.Location = New System.Drawing.Point(204, 2)
        Me.btn_Almoxarifado.Name = "btn_Almoxarifado"
        Me.btn_Almoxarifado.Size = New System.Drawing.Size(25, 23)
        Me.btn_Almoxarifado.TabIndex = 28
        Me.btn_Almoxarifado.Tag = "tag_Almoxarifado"
        Me.btn_Almoxarifado.Text = "..."
        Me.btn_Almoxarifado.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Almoxarifado.UseVisualStyleBackColor = True
        '
        'lbl_Almoxarifado
        '
        Me.lbl_Almoxarifado.AutoSize = True
        Me.lbl_Almoxarifado.Enabled = False
        Me.lbl_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Almoxarifado.Location = New System.Drawing.Point(231, 7)
        Me.lbl_Almoxarifado.Name = "lbl_Almoxarifado"
        Me.lbl_Almoxarifado.Size = New System.Drawing.Size(97, 13)
        Me.lbl_Almoxarifado.TabIndex = 266
        Me.lbl_Almoxarifado.Tag = ""
        Me.lbl_Almoxarifado.Text = "ALMOXARIFADO"
        '
        'lay_Lote
        '
        Me.lay_Lote.Controls.Add(Me.lkb_Lote)
        Me.lay_Lote.Controls.Add(Me.txt_Lote)
        Me.lay_Lote.Controls.Add(Me.btn_Lote)
        Me.lay_Lote.Controls.Add(Me.lbl_Lote)
        Me.lay_Lote.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Lote.Location = New System.Drawing.Point(0, 478)
        Me.lay_Lote.Name = "lay_Lote"
        Me.lay_Lote.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Lote.TabIndex = 19
        Me.lay_Lote.Tag = "tag_lote"
        '
        'lkb_Lote
        '
        Me.lkb_Lote.AutoSize = True
        Me.lkb_Lote.Enabled = False
        Me.lkb_Lote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkb_Lote.Location = New System.Drawing.Point(98, 6)
        Me.lkb_Lote.Name = "lkb_Lote"
        Me.lkb_Lote.Size = New System.Drawing.Size(28, 13)
        Me.lkb_Lote.TabIndex = 266
        Me.lkb_Lote.Tag = "tag_lote"
        Me.lkb_Lote.Text = "Lote"
        '
        'lay_PrDesconto
        '
        Me.lay_PrDesconto.Controls.Add(Me.lbl_Desconto_especial)
        Me.lay_PrDesconto.Controls.Add(Me.lbl_PrDesconto_Cascata)
        Me.lay_PrDesconto.Controls.Add(Me.txt_PrDesconto)
        Me.lay_PrDesconto.Controls.Add(Me.Label30)
        Me.lay_PrDesconto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_PrDesconto.Location = New System.Drawing.Point(0, 454)
        Me.lay_PrDesconto.Name = "lay_PrDesconto"
        Me.lay_PrDesconto.Size = New System.Drawing.Size(1331, 24)
        Me.lay_PrDesconto.TabIndex = 18
        Me.lay_PrDesconto.Tag = "tag_prdesconto"
        '
        'lbl_Desconto_especial
        '
        Me.lbl_Desconto_especial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Desconto_especial.Location = New System.Drawing.Point(661, 6)
        Me.lbl_Desconto_especial.Name = "lbl_Desconto_especial"
        Me.lbl_Desconto_especial.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Desconto_especial.TabIndex = 261
        Me.lbl_Desconto_especial.Text = "DESCONTO ESPECIAL"
        Me.lbl_Desconto_especial.Visible = False
        '
        'lbl_PrDesconto_Cascata
        '
        Me.lbl_PrDesconto_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata.Location = New System.Drawing.Point(237, 7)
        Me.lbl_PrDesconto_Cascata.Name = "lbl_PrDesconto_Cascata"
        Me.lbl_PrDesconto_Cascata.Size = New System.Drawing.Size(80, 13)
        Me.lbl_PrDesconto_Cascata.TabIndex = 260
        Me.lbl_PrDesconto_Cascata.Text = "0,00"
        '
        'lay_VlDesconto
        '
        Me.lay_VlDesconto.Controls.Add(Me.txt_VlDesconto)
        Me.lay_VlDesconto.Controls.Add(Me.Label31)
        Me.lay_VlDesconto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_VlDesconto.Location = New System.Drawing.Point(0, 430)
        Me.lay_VlDesconto.Name = "lay_VlDesconto"
        Me.lay_VlDesconto.Size = New System.Drawing.Size(1331, 24)
        Me.lay_VlDesconto.TabIndex = 17
        Me.lay_VlDesconto.Tag = "tag_vldesconto"
        '
        'lay_PrComissao
        '
        Me.lay_PrComissao.Controls.Add(Me.txt_PrComissao)
        Me.lay_PrComissao.Controls.Add(Me.lab_PrComissao)
        Me.lay_PrComissao.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_PrComissao.Location = New System.Drawing.Point(0, 406)
        Me.lay_PrComissao.Name = "lay_PrComissao"
        Me.lay_PrComissao.Size = New System.Drawing.Size(1331, 24)
        Me.lay_PrComissao.TabIndex = 16
        Me.lay_PrComissao.Tag = "tag_prcomissao"
        '
        'lay_PrReducao_ST
        '
        Me.lay_PrReducao_ST.Controls.Add(Me.txt_PrReducaoST)
        Me.lay_PrReducao_ST.Controls.Add(Me.Label26)
        Me.lay_PrReducao_ST.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_PrReducao_ST.Location = New System.Drawing.Point(0, 382)
        Me.lay_PrReducao_ST.Name = "lay_PrReducao_ST"
        Me.lay_PrReducao_ST.Size = New System.Drawing.Size(1331, 24)
        Me.lay_PrReducao_ST.TabIndex = 15
        Me.lay_PrReducao_ST.Tag = "tag_prreducaost"
        '
        'txt_PrReducaoST
        '
        Me.txt_PrReducaoST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrReducaoST.Location = New System.Drawing.Point(144, 3)
        Me.txt_PrReducaoST.Name = "txt_PrReducaoST"
        Me.txt_PrReducaoST.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrReducaoST.TabIndex = 21
        Me.txt_PrReducaoST.Tag = "tag_prreducaost"
        Me.txt_PrReducaoST.Text = "0,0000"
        Me.txt_PrReducaoST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(48, 7)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(78, 13)
        Me.Label26.TabIndex = 253
        Me.Label26.Tag = "tag_prreducaost"
        Me.Label26.Text = "% Redução ST"
        '
        'lay_PrReducao
        '
        Me.lay_PrReducao.Controls.Add(Me.txt_PrReducao)
        Me.lay_PrReducao.Controls.Add(Me.Label16)
        Me.lay_PrReducao.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_PrReducao.Location = New System.Drawing.Point(0, 358)
        Me.lay_PrReducao.Name = "lay_PrReducao"
        Me.lay_PrReducao.Size = New System.Drawing.Size(1331, 24)
        Me.lay_PrReducao.TabIndex = 14
        Me.lay_PrReducao.Tag = "tag_prreducao"
        '
        'lay_AliquotaIPI
        '
        Me.lay_AliquotaIPI.Controls.Add(Me.txt_AliquotaIPI)
        Me.lay_AliquotaIPI.Controls.Add(Me.Label15)
        Me.lay_AliquotaIPI.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_AliquotaIPI.Location = New System.Drawing.Point(0, 334)
        Me.lay_AliquotaIPI.Name = "lay_AliquotaIPI"
        Me.lay_AliquotaIPI.Size = New System.Drawing.Size(1331, 24)
        Me.lay_AliquotaIPI.TabIndex = 13
        Me.lay_AliquotaIPI.Tag = "tag_aliquota_ipi"
        '
        'lay_PrMargem_ST
        '
        Me.lay_PrMargem_ST.Controls.Add(Me.txt_PrMargem_ST)
        Me.lay_PrMargem_ST.Controls.Add(Me.lab_PrMargem_ST)
        Me.lay_PrMargem_ST.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_PrMargem_ST.Location = New System.Drawing.Point(0, 310)
        Me.lay_PrMargem_ST.Name = "lay_PrMargem_ST"
        Me.lay_PrMargem_ST.Size = New System.Drawing.Size(1331, 24)
        Me.lay_PrMargem_ST.TabIndex = 12
        Me.lay_PrMargem_ST.Tag = "tag_PrMargem_ST"
        '
        'txt_PrMargem_ST
        '
        Me.txt_PrMargem_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrMargem_ST.Location = New System.Drawing.Point(144, 3)
        Me.txt_PrMargem_ST.Name = "txt_PrMargem_ST"
        Me.txt_PrMargem_ST.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrMargem_ST.TabIndex = 18
        Me.txt_PrMargem_ST.Tag = "tag_PrMargem_ST"
        Me.txt_PrMargem_ST.Text = "0,00"
        Me.txt_PrMargem_ST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_PrMargem_ST
        '
        Me.lab_PrMargem_ST.AutoSize = True
        Me.lab_PrMargem_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrMargem_ST.Location = New System.Drawing.Point(21, 7)
        Me.lab_PrMargem_ST.Name = "lab_PrMargem_ST"
        Me.lab_PrMargem_ST.Size = New System.Drawing.Size(105, 13)
        Me.lab_PrMargem_ST.TabIndex = 247
        Me.lab_PrMargem_ST.Tag = "tag_PrMargem_ST"
        Me.lab_PrMargem_ST.Text = "% Margem ST - MVA"
        '
        'lay_AliquotaICMS_ST
        '
        Me.lay_AliquotaICMS_ST.Controls.Add(Me.txt_AliquotaICMS_ST)
        Me.lay_AliquotaICMS_ST.Controls.Add(Me.lab_AliquotaICMS_ST)
        Me.lay_AliquotaICMS_ST.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_AliquotaICMS_ST.Location = New System.Drawing.Point(0, 286)
        Me.lay_AliquotaICMS_ST.Name = "lay_AliquotaICMS_ST"
        Me.lay_AliquotaICMS_ST.Size = New System.Drawing.Size(1331, 24)
        Me.lay_AliquotaICMS_ST.TabIndex = 11
        Me.lay_AliquotaICMS_ST.Tag = "tag_AliquotaICMS_ST"
        '
        'txt_AliquotaICMS_ST
        '
        Me.txt_AliquotaICMS_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AliquotaICMS_ST.Location = New System.Drawing.Point(144, 3)
        Me.txt_AliquotaICMS_ST.Name = "txt_AliquotaICMS_ST"
        Me.txt_AliquotaICMS_ST.Size = New System.Drawing.Size(86, 21)
        Me.txt_AliquotaICMS_ST.TabIndex = 17
        Me.txt_AliquotaICMS_ST.Tag = "tag_AliquotaICMS_ST"
        Me.txt_AliquotaICMS_ST.Text = "0,00"
        Me.txt_AliquotaICMS_ST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_AliquotaICMS_ST
        '
        Me.lab_AliquotaICMS_ST.AutoSize = True
        Me.lab_AliquotaICMS_ST.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_AliquotaICMS_ST.Location = New System.Drawing.Point(37, 7)
        Me.lab_AliquotaICMS_ST.Name = "lab_AliquotaICMS_ST"
        Me.lab_AliquotaICMS_ST.Size = New System.Drawing.Size(89, 13)
        Me.lab_AliquotaICMS_ST.TabIndex = 249
        Me.lab_AliquotaICMS_ST.Tag = "tag_AliquotaICMS_ST"
        Me.lab_AliquotaICMS_ST.Text = "Aliquota ICMS ST"
        '
        'lay_Aliquota_ICMS
        '
        Me.lay_Aliquota_ICMS.Controls.Add(Me.txt_Aliquota_ICMS)
        Me.lay_Aliquota_ICMS.Controls.Add(Me.lab_Aliquota_ICMS)
        Me.lay_Aliquota_ICMS.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Aliquota_ICMS.Location = New System.Drawing.Point(0, 262)
        Me.lay_Aliquota_ICMS.Name = "lay_Aliquota_ICMS"
        Me.lay_Aliquota_ICMS.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Aliquota_ICMS.TabIndex = 10
        Me.lay_Aliquota_ICMS.Tag = "tag_aliquota_icms"
        '
        'lay_VlTotal_Moeda
        '
        Me.lay_VlTotal_Moeda.Controls.Add(Me.ed_VlTotal_Moeda)
        Me.lay_VlTotal_Moeda.Controls.Add(Me.lab_VlTotal_Moeda)
        Me.lay_VlTotal_Moeda.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_VlTotal_Moeda.Location = New System.Drawing.Point(0, 238)
        Me.lay_VlTotal_Moeda.Name = "lay_VlTotal_Moeda"
        Me.lay_VlTotal_Moeda.Size = New System.Drawing.Size(1331, 24)
        Me.lay_VlTotal_Moeda.TabIndex = 9
        Me.lay_VlTotal_Moeda.Tag = "tag_VlTotal_Moeda"
        '
        'ed_VlTotal_Moeda
        '
        Me.ed_VlTotal_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Moeda.Location = New System.Drawing.Point(144, 3)
        Me.ed_VlTotal_Moeda.Name = "ed_VlTotal_Moeda"
        Me.ed_VlTotal_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal_Moeda.TabIndex = 15
        Me.ed_VlTotal_Moeda.Tag = "tag_VlTotal_Moeda"
        Me.ed_VlTotal_Moeda.Text = "0,00"
        Me.ed_VlTotal_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlTotal_Moeda
        '
        Me.lab_VlTotal_Moeda.AutoSize = True
        Me.lab_VlTotal_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlTotal_Moeda.Location = New System.Drawing.Point(20, 7)
        Me.lab_VlTotal_Moeda.Name = "lab_VlTotal_Moeda"
        Me.lab_VlTotal_Moeda.Size = New System.Drawing.Size(106, 13)
        Me.lab_VlTotal_Moeda.TabIndex = 235
        Me.lab_VlTotal_Moeda.Tag = "tag_VlTotal_Moeda"
        Me.lab_VlTotal_Moeda.Text = "Vl. Total Item Moeda"
        '
        'lay_VlTotal
        '
        Me.lay_VlTotal.Controls.Add(Me.ed_VlTotal)
        Me.lay_VlTotal.Controls.Add(Me.lbl_Tabela_Preco)
        Me.lay_VlTotal.Controls.Add(Me.Label12)
        Me.lay_VlTotal.Controls.Add(Me.lbl_Tabela_Preco_Nome)
        Me.lay_VlTotal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_VlTotal.Location = New System.Drawing.Point(0, 214)
        Me.lay_VlTotal.Name = "lay_VlTotal"
        Me.lay_VlTotal.Size = New System.Drawing.Size(1331, 24)
        Me.lay_VlTotal.TabIndex = 8
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(663, 7)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Tabela_Preco.TabIndex = 250
        Me.lbl_Tabela_Preco.Text = "CODIGO TABELA PRECO"
        Me.lbl_Tabela_Preco.Visible = False
        '
        'lbl_Tabela_Preco_Nome
        '
        Me.lbl_Tabela_Preco_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco_Nome.Location = New System.Drawing.Point(236, 7)
        Me.lbl_Tabela_Preco_Nome.Name = "lbl_Tabela_Preco_Nome"
        Me.lbl_Tabela_Preco_Nome.Size = New System.Drawing.Size(421, 13)
        Me.lbl_Tabela_Preco_Nome.TabIndex = 251
        Me.lbl_Tabela_Preco_Nome.Text = "TABELA PRECO"
        '
        'lay_VlUnitario
        '
        Me.lay_VlUnitario.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.lay_VlUnitario.Controls.Add(Me.btn_TabelaPreco)
        Me.lay_VlUnitario.Controls.Add(Me.Label10)
        Me.lay_VlUnitario.Controls.Add(Me.txt_VlUnitario)
        Me.lay_VlUnitario.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.lay_VlUnitario.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_VlUnitario.Location = New System.Drawing.Point(0, 190)
        Me.lay_VlUnitario.Name = "lay_VlUnitario"
        Me.lay_VlUnitario.Size = New System.Drawing.Size(1331, 24)
        Me.lay_VlUnitario.TabIndex = 7
        '
        'lay_VlUnitario_Moeda
        '
        Me.lay_VlUnitario_Moeda.Controls.Add(Me.txt_VlUnitario_Moeda)
        Me.lay_VlUnitario_Moeda.Controls.Add(Me.lab_VlUnitario_Moeda)
        Me.lay_VlUnitario_Moeda.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_VlUnitario_Moeda.Location = New System.Drawing.Point(0, 166)
        Me.lay_VlUnitario_Moeda.Name = "lay_VlUnitario_Moeda"
        Me.lay_VlUnitario_Moeda.Size = New System.Drawing.Size(1331, 24)
        Me.lay_VlUnitario_Moeda.TabIndex = 6
        Me.lay_VlUnitario_Moeda.Tag = "tag_vlunitario_moeda"
        '
        'txt_VlUnitario_Moeda
        '
        Me.txt_VlUnitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario_Moeda.Location = New System.Drawing.Point(144, 3)
        Me.txt_VlUnitario_Moeda.Name = "txt_VlUnitario_Moeda"
        Me.txt_VlUnitario_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario_Moeda.TabIndex = 10
        Me.txt_VlUnitario_Moeda.Tag = "tag_vlunitario_moeda"
        Me.txt_VlUnitario_Moeda.Text = "0,00"
        Me.txt_VlUnitario_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlUnitario_Moeda
        '
        Me.lab_VlUnitario_Moeda.AutoSize = True
        Me.lab_VlUnitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlUnitario_Moeda.Location = New System.Drawing.Point(32, 7)
        Me.lab_VlUnitario_Moeda.Name = "lab_VlUnitario_Moeda"
        Me.lab_VlUnitario_Moeda.Size = New System.Drawing.Size(94, 13)
        Me.lab_VlUnitario_Moeda.TabIndex = 234
        Me.lab_VlUnitario_Moeda.Tag = "tag_vlunitario_moeda"
        Me.lab_VlUnitario_Moeda.Text = "Vl. Unitário Moeda"
        '
        'lay_Quantidade
        '
        Me.lay_Quantidade.Controls.Add(Me.txt_NrQuantidade)
        Me.lay_Quantidade.Controls.Add(Me.lbl_Unidade)
        Me.lay_Quantidade.Controls.Add(Me.txt_NrQuantidade_Entregue)
        Me.lay_Quantidade.Controls.Add(Me.lab_Quantidade_Entregue)
        Me.lay_Quantidade.Controls.Add(Me.Label4)
        Me.lay_Quantidade.Controls.Add(Me.lbl_NrQuantidade_Convertida)
        Me.lay_Quantidade.Controls.Add(Me.lbl_VlUnitario_Convertido)
        Me.lay_Quantidade.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Quantidade.Location = New System.Drawing.Point(0, 142)
        Me.lay_Quantidade.Name = "lay_Quantidade"
        Me.lay_Quantidade.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Quantidade.TabIndex = 5
        '
        'lbl_NrQuantidade_Convertida
        '
        Me.lbl_NrQuantidade_Convertida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrQuantidade_Convertida.Location = New System.Drawing.Point(463, 7)
        Me.lbl_NrQuantidade_Convertida.Name = "lbl_NrQuantidade_Convertida"
        Me.lbl_NrQuantidade_Convertida.Size = New System.Drawing.Size(154, 13)
        Me.lbl_NrQuantidade_Convertida.TabIndex = 240
        Me.lbl_NrQuantidade_Convertida.Text = "QUANTIDADE CONVERTIDA"
        Me.lbl_NrQuantidade_Convertida.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_NrQuantidade_Convertida.Visible = False
        '
        'lbl_VlUnitario_Convertido
        '
        Me.lbl_VlUnitario_Convertido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlUnitario_Convertido.Location = New System.Drawing.Point(630, 7)
        Me.lbl_VlUnitario_Convertido.Name = "lbl_VlUnitario_Convertido"
        Me.lbl_VlUnitario_Convertido.Size = New System.Drawing.Size(177, 13)
        Me.lbl_VlUnitario_Convertido.TabIndex = 241
        Me.lbl_VlUnitario_Convertido.Text = "VALOR UNITARIO CONVERTIDO"
        Me.lbl_VlUnitario_Convertido.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_VlUnitario_Convertido.Visible = False
        '
        'lay_Vendedor
        '
        Me.lay_Vendedor.Controls.Add(Me.Label27)
        Me.lay_Vendedor.Controls.Add(Me.txt_Vendedor)
        Me.lay_Vendedor.Controls.Add(Me.btn_Vendedor)
        Me.lay_Vendedor.Controls.Add(Me.lbl_Vendedor)
        Me.lay_Vendedor.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Vendedor.Location = New System.Drawing.Point(0, 118)
        Me.lay_Vendedor.Name = "lay_Vendedor"
        Me.lay_Vendedor.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Vendedor.TabIndex = 4
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(65, 6)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(61, 13)
        Me.Label27.TabIndex = 183
        Me.Label27.Text = "Vendedor"
        '
        'lay_CME
        '
        Me.lay_CME.Controls.Add(Me.lkb_CME)
        Me.lay_CME.Controls.Add(Me.txt_CME)
        Me.lay_CME.Controls.Add(Me.lbl_CME)
        Me.lay_CME.Controls.Add(Me.btn_CME)
        Me.lay_CME.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_CME.Location = New System.Drawing.Point(0, 94)
        Me.lay_CME.Name = "lay_CME"
        Me.lay_CME.Size = New System.Drawing.Size(1331, 24)
        Me.lay_CME.TabIndex = 3
        '
        'lkb_CME
        '
        Me.lkb_CME.AutoSize = True
        Me.lkb_CME.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkb_CME.Location = New System.Drawing.Point(68, 6)
        Me.lkb_CME.Name = "lkb_CME"
        Me.lkb_CME.Size = New System.Drawing.Size(58, 13)
        Me.lkb_CME.TabIndex = 182
        Me.lkb_CME.Text = "Natureza"
        '
        'lay_Produto
        '
        Me.lay_Produto.Controls.Add(Me.Label14)
        Me.lay_Produto.Controls.Add(Me.txt_Produto)
        Me.lay_Produto.Controls.Add(Me.lbl_Produto)
        Me.lay_Produto.Controls.Add(Me.btn_Produto)
        Me.lay_Produto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Produto.Location = New System.Drawing.Point(0, 70)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Size = New System.Drawing.Size(1331, 24)
        Me.lay_Produto.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(74, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 13)
        Me.Label14.TabIndex = 181
        Me.Label14.Text = "Produto"
        '
        'lay_Item
        '
        Me.lay_Item.Controls.Add(Me.ed_Item)
        Me.lay_Item.Controls.Add(Me.Label3)
        Me.lay_Item.Controls.Add(Me.lbl_Estoque)
        Me.lay_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Item.Location = New System.Drawing.Point(0, 35)
        Me.lay_Item.Name = "lay_Item"
        Me.lay_Item.Size = New System.Drawing.Size(1331, 35)
        Me.lay_Item.TabIndex = 1
        '
        'lbl_Estoque
        '
        Me.lbl_Estoque.AutoSize = True
        Me.lbl_Estoque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Estoque.Location = New System.Drawing.Point(231, 18)
        Me.lbl_Estoque.Name = "lbl_Estoque"
        Me.lbl_Estoque.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Estoque.TabIndex = 267
        Me.lbl_Estoque.Text = "ESTOQUE"
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 13)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1331, 22)
        Me.stb_Usuarios.TabIndex = 0
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label33.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label33.Location = New System.Drawing.Point(0, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(116, 13)
        Me.Label33.TabIndex = 126
        Me.Label33.Text = "Lançamento dos Itens "
        '
        'ed_DtCadastro
        '
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Size = New System.Drawing.Size(93, 17)
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        '
        'lbl_DtCadastro
        '
        Me.lbl_DtCadastro.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lbl_DtCadastro.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.lbl_DtCadastro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtCadastro.Name = "lbl_DtCadastro"
        Me.lbl_DtCadastro.Size = New System.Drawing.Size(130, 17)
        Me.lbl_DtCadastro.Text = "99/99/9999 00:00:00"
        Me.lbl_DtCadastro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ed_Usuario_Cadastro
        '
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Cadastro.Text = " por "
        '
        'lbl_Usuario
        '
        Me.lbl_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Usuario.Name = "lbl_Usuario"
        Me.lbl_Usuario.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuario.Text = "Usuário Cadastrou"
        '
        'ed_DtAtualizacao
        '
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Size = New System.Drawing.Size(92, 17)
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        '
        'lbl_DtAtualizacao
        '
        Me.lbl_DtAtualizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtAtualizacao.Name = "lbl_DtAtualizacao"
        Me.lbl_DtAtualizacao.Size = New System.Drawing.Size(140, 17)
        Me.lbl_DtAtualizacao.Text = "99/99/9999 00:00:0000"
        '
        'ed_Usuario_Atualizou
        '
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Atualizou.Text = " por "
        '
        'lbl_UsuarioAt
        '
        Me.lbl_UsuarioAt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAt.Name = "lbl_UsuarioAt"
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 17)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 659)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1348, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(500, 17)
        Me.ToolStripStatusLabel1.Text = "Status"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.ed_VlTotal_Liquido)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Desconto)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Cofins)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_PIS)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Produtos)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_IPI)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_ICMSSubst)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_ICMS)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVlBase_ICMSSubst)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVlBase_ICMS)
        Me.GroupBox3.Controls.Add(Me.ed_TotalQuantidade)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 572)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1348, 87)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Valores Totais Itens"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(925, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 123
        Me.Label2.Text = "VL. Líquido"
        '
        'ed_VlTotal_Liquido
        '
        Me.ed_VlTotal_Liquido.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Liquido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Liquido.Location = New System.Drawing.Point(897, 34)
        Me.ed_VlTotal_Liquido.Name = "ed_VlTotal_Liquido"
        Me.ed_VlTotal_Liquido.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal_Liquido.TabIndex = 122
        Me.ed_VlTotal_Liquido.Text = "0,00"
        Me.ed_VlTotal_Liquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(735, 18)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 121
        Me.Label13.Text = "VL. Desconto"
        '
        'ed_TotalVl_Desconto
        '
        Me.ed_TotalVl_Desconto.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Desconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Desconto.Location = New System.Drawing.Point(719, 34)
        Me.ed_TotalVl_Desconto.Name = "ed_TotalVl_Desconto"
        Me.ed_TotalVl_Desconto.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Desconto.TabIndex = 120
        Me.ed_TotalVl_Desconto.Text = "0,00"
        Me.ed_TotalVl_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(661, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 91
        Me.Label9.Text = "VL. Cofins"
        '
        'ed_TotalVl_Cofins
        '
        Me.ed_TotalVl_Cofins.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Cofins.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Cofins.Location = New System.Drawing.Point(630, 34)
        Me.ed_TotalVl_Cofins.Name = "ed_TotalVl_Cofins"
        Me.ed_TotalVl_Cofins.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Cofins.TabIndex = 90
        Me.ed_TotalVl_Cofins.Text = "0,00"
        Me.ed_TotalVl_Cofins.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(586, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 89
        Me.Label8.Text = "VL. PIS"
        '
        'ed_TotalVl_PIS
        '
        Me.ed_TotalVl_PIS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_PIS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_PIS.Location = New System.Drawing.Point(541, 34)
        Me.ed_TotalVl_PIS.Name = "ed_TotalVl_PIS"
        Me.ed_TotalVl_PIS.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_PIS.TabIndex = 88
        Me.ed_TotalVl_PIS.Text = "0,00"
        Me.ed_TotalVl_PIS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(826, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(68, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "VL. Produtos"
        '
        'ed_TotalVl_Produtos
        '
        Me.ed_TotalVl_Produtos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_Produtos.Location = New System.Drawing.Point(808, 34)
        Me.ed_TotalVl_Produtos.Name = "ed_TotalVl_Produtos"
        Me.ed_TotalVl_Produtos.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Produtos.TabIndex = 81
        Me.ed_TotalVl_Produtos.Text = "0,00"
        Me.ed_TotalVl_Produtos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(499, 18)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(39, 13)
        Me.Label23.TabIndex = 78
        Me.Label23.Text = "VL. IPI"
        '
        'ed_TotalVl_IPI
        '
        Me.ed_TotalVl_IPI.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_IPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_IPI.Location = New System.Drawing.Point(452, 34)
        Me.ed_TotalVl_IPI.Name = "ed_TotalVl_IPI"
        Me.ed_TotalVl_IPI.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_IPI.TabIndex = 77
        Me.ed_TotalVl_IPI.Text = "0,00"
        Me.ed_TotalVl_IPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(373, 18)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(76, 13)
        Me.Label21.TabIndex = 76
        Me.Label21.Text = "VL. ICMS Subs"
        '
        'ed_TotalVl_ICMSSubst
        '
        Me.ed_TotalVl_ICMSSubst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_ICMSSubst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_ICMSSubst.Location = New System.Drawing.Point(363, 34)
        Me.ed_TotalVl_ICMSSubst.Name = "ed_TotalVl_ICMSSubst"
        Me.ed_TotalVl_ICMSSubst.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_ICMSSubst.TabIndex = 75
        Me.ed_TotalVl_ICMSSubst.Text = "0,00"
        Me.ed_TotalVl_ICMSSubst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(221, 18)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 13)
        Me.Label22.TabIndex = 74
        Me.Label22.Text = "VL. ICMS"
        '
        'ed_TotalVl_ICMS
        '
        Me.ed_TotalVl_ICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVl_ICMS.Location = New System.Drawing.Point(185, 34)
        Me.ed_TotalVl_ICMS.Name = "ed_TotalVl_ICMS"
        Me.ed_TotalVl_ICMS.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_ICMS.TabIndex = 73
        Me.ed_TotalVl_ICMS.Text = "0,00"
        Me.ed_TotalVl_ICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(276, 18)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(84, 13)
        Me.Label20.TabIndex = 72
        Me.Label20.Text = "VL. B. ICMS Sub"
        '
        'ed_TotalVlBase_ICMSSubst
        '
        Me.ed_TotalVlBase_ICMSSubst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVlBase_ICMSSubst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVlBase_ICMSSubst.Location = New System.Drawing.Point(274, 34)
        Me.ed_TotalVlBase_ICMSSubst.Name = "ed_TotalVlBase_ICMSSubst"
        Me.ed_TotalVlBase_ICMSSubst.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVlBase_ICMSSubst.TabIndex = 71
        Me.ed_TotalVlBase_ICMSSubst.Text = "0,00"
        Me.ed_TotalVlBase_ICMSSubst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(30, 18)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 70
        Me.Label18.Text = "Quantidade"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(106, 18)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(76, 13)
        Me.Label19.TabIndex = 69
        Me.Label19.Text = "VL. Base ICMS"
        '
        'ed_TotalVlBase_ICMS
        '
        Me.ed_TotalVlBase_ICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVlBase_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalVlBase_ICMS.Location = New System.Drawing.Point(96, 34)
        Me.ed_TotalVlBase_ICMS.Name = "ed_TotalVlBase_ICMS"
        Me.ed_TotalVlBase_ICMS.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVlBase_ICMS.TabIndex = 68
        Me.ed_TotalVlBase_ICMS.Text = "0,00"
        Me.ed_TotalVlBase_ICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_TotalQuantidade
        '
        Me.ed_TotalQuantidade.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_TotalQuantidade.Location = New System.Drawing.Point(7, 34)
        Me.ed_TotalQuantidade.Name = "ed_TotalQuantidade"
        Me.ed_TotalQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalQuantidade.TabIndex = 67
        Me.ed_TotalQuantidade.Text = "0,00"
        Me.ed_TotalQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_MATERIAL, Me.CD_IDENTIFICACAO, Me.DS_MATERIAL, Me.DS_UNIDADE, Me.DS_CFOP, Me.DS_EXTENSAO_CONTABIL, Me.DS_SITTRIBUTARIA, Me.CD_CME, Me.DS_CME, Me.CD_NCM, Me.DS_LOTE, Me.CD_CONTA_CTB, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_DESCONTO_RATEADO, Me.VL_ICMS, Me.VL_ISENTAS_ICMS, Me.VL_OUTRAS_ICMS, Me.VL_TOTAL, Me.VL_LIQUIDO, Me.CD_ID, Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO, Me.CD_LOTE, Me.CD_ALMOXARIFADO})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 451)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(1348, 121)
        Me.dgv_Detalhamento.TabIndex = 7
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_MATERIAL.HeaderText = "Cód."
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        Me.CD_MATERIAL.Width = 40
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.Width = 110
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Format = "d"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DS_MATERIAL.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_MATERIAL.FillWeight = 129.813!
        Me.DS_MATERIAL.HeaderText = "Produto"
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        '
        'DS_UNIDADE
        '
        Me.DS_UNIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UNIDADE.DataPropertyName = "DS_UNIDADE"
        Me.DS_UNIDADE.HeaderText = "UN"
        Me.DS_UNIDADE.Name = "DS_UNIDADE"
        Me.DS_UNIDADE.Width = 35
        '
        'DS_CFOP
        '
        Me.DS_CFOP.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CFOP.DataPropertyName = "DS_CFOP"
        Me.DS_CFOP.HeaderText = "CFOP"
        Me.DS_CFOP.Name = "DS_CFOP"
        Me.DS_CFOP.Width = 40
        '
        'DS_EXTENSAO_CONTABIL
        '
        Me.DS_EXTENSAO_CONTABIL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_EXTENSAO_CONTABIL.DataPropertyName = "DS_EXTENSAO_CONTABIL"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_EXTENSAO_CONTABIL.DefaultCellStyle = DataGridViewCellStyle5
        Me.DS_EXTENSAO_CONTABIL.HeaderText = "Ext."
        Me.DS_EXTENSAO_CONTABIL.Name = "DS_EXTENSAO_CONTABIL"
        Me.DS_EXTENSAO_CONTABIL.Width = 40
        '
        'DS_SITTRIBUTARIA
        '
        Me.DS_SITTRIBUTARIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SITTRIBUTARIA.DataPropertyName = "DS_SITTRIBUTARIA"
        Me.DS_SITTRIBUTARIA.HeaderText = "CST"
        Me.DS_SITTRIBUTARIA.Name = "DS_SITTRIBUTARIA"
        Me.DS_SITTRIBUTARIA.Width = 30
        '
        'CD_CME
        '
        Me.CD_CME.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CME.DataPropertyName = "CD_CME"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.NullValue = Nothing
        Me.CD_CME.DefaultCellStyle = DataGridViewCellStyle6
        Me.CD_CME.FillWeight = 90.29113!
        Me.CD_CME.HeaderText = "Cód."
        Me.CD_CME.Name = "CD_CME"
        Me.CD_CME.Width = 40
        '
        'DS_CME
        '
        Me.DS_CME.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CME.DataPropertyName = "DS_CME"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.DS_CME.DefaultCellStyle = DataGridViewCellStyle7
        Me.DS_CME.FillWeight = 83.60603!
        Me.DS_CME.HeaderText = "Natureza"
        Me.DS_CME.Name = "DS_CME"
        Me.DS_CME.Width = 175
        '
        'CD_NCM
        '
        Me.CD_NCM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_NCM.DataPropertyName = "CD_NCM"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_NCM.DefaultCellStyle = DataGridViewCellStyle8
        Me.CD_NCM.HeaderText = "NCM"
        Me.CD_NCM.Name = "CD_NCM"
        Me.CD_NCM.Width = 70
        '
        'DS_LOTE
        '
        Me.DS_LOTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOTE.DataPropertyName = "DS_LOTE"
        Me.DS_LOTE.HeaderText = "Lote"
        Me.DS_LOTE.Name = "DS_LOTE"
        '
        'CD_CONTA_CTB
        '
        Me.CD_CONTA_CTB.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CONTA_CTB.DataPropertyName = "CD_CONTA_CTB"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_CONTA_CTB.DefaultCellStyle = DataGridViewCellStyle9
        Me.CD_CONTA_CTB.HeaderText = "Conta"
        Me.CD_CONTA_CTB.Name = "CD_CONTA_CTB"
        Me.CD_CONTA_CTB.Width = 45
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle10
        Me.NR_QUANTIDADE.FillWeight = 77.7769!
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle11
        Me.VL_UNITARIO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        '
        'VL_DESCONTO_RATEADO
        '
        Me.VL_DESCONTO_RATEADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_RATEADO.DataPropertyName = "VL_DESCONTO_RATEADO"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.VL_DESCONTO_RATEADO.DefaultCellStyle = DataGridViewCellStyle12
        Me.VL_DESCONTO_RATEADO.HeaderText = "Desc. Rat."
        Me.VL_DESCONTO_RATEADO.Name = "VL_DESCONTO_RATEADO"
        Me.VL_DESCONTO_RATEADO.Width = 65
        '
        'VL_ICMS
        '
        Me.VL_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ICMS.DataPropertyName = "VL_ICMS"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ICMS.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_ICMS.HeaderText = "Vl. Icms"
        Me.VL_ICMS.Name = "VL_ICMS"
        Me.VL_ICMS.Width = 65
        '
        'VL_ISENTAS_ICMS
        '
        Me.VL_ISENTAS_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ISENTAS_ICMS.DataPropertyName = "VL_ISENTAS_ICMS"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ISENTAS_ICMS.DefaultCellStyle = DataGridViewCellStyle14
        Me.VL_ISENTAS_ICMS.HeaderText = "Vl. Isentas Icms"
        Me.VL_ISENTAS_ICMS.Name = "VL_ISENTAS_ICMS"
        '
        'VL_OUTRAS_ICMS
        '
        Me.VL_OUTRAS_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_OUTRAS_ICMS.DataPropertyName = "VL_OUTRAS_ICMS"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_OUTRAS_ICMS.DefaultCellStyle = DataGridViewCellStyle15
        Me.VL_OUTRAS_ICMS.HeaderText = "Vl. Outras Icms"
        Me.VL_OUTRAS_ICMS.Name = "VL_OUTRAS_ICMS"
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle16
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        '
        'VL_LIQUIDO
        '
        Me.VL_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIQUIDO.DataPropertyName = "VL_LIQUIDO"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "N2"
        DataGridViewCellStyle17.NullValue = "0"
        Me.VL_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle17
        Me.VL_LIQUIDO.HeaderText = "Vl. Líquido"
        Me.VL_LIQUIDO.Name = "VL_LIQUIDO"
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 64
        '
        'DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO
        '
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO.DataPropertyName = "DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO.HeaderText = "Usuário Aut."
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO.Name = "DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_USUARIO_AUTORIZOU_DESCONTO.ReadOnly = True
        '
        'CD_LOTE
        '
        Me.CD_LOTE.DataPropertyName = "CD_LOTE"
        Me.CD_LOTE.HeaderText = "CD_LOTE"
        Me.CD_LOTE.Name = "CD_LOTE"
        Me.CD_LOTE.Visible = False
        Me.CD_LOTE.Width = 81
        '
        'CD_ALMOXARIFADO
        '
        Me.CD_ALMOXARIFADO.DataPropertyName = "CD_ALMOXARIFADO"
        Me.CD_ALMOXARIFADO.HeaderText = "CD_ALMOXARIFADO"
        Me.CD_ALMOXARIFADO.Name = "CD_ALMOXARIFADO"
        Me.CD_ALMOXARIFADO.Visible = False
        Me.CD_ALMOXARIFADO.Width = 137
        '
        'frm_Notas_Faturamento_Itens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1348, 681)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Notas_Faturamento_Itens"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Lançamento Itens Notas Fiscais de Venda"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.lay_Obs.ResumeLayout(False)
        Me.lay_Obs.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.lay_Entidade_Venda_Ordem.ResumeLayout(False)
        Me.lay_Entidade_Venda_Ordem.PerformLayout()
        Me.lay_Almoxarifado.ResumeLayout(False)
        Me.lay_Almoxarifado.PerformLayout()
        Me.lay_Lote.ResumeLayout(False)
        Me.lay_Lote.PerformLayout()
        Me.lay_PrDesconto.ResumeLayout(False)
        Me.lay_PrDesconto.PerformLayout()
        Me.lay_VlDesconto.ResumeLayout(False)
        Me.lay_VlDesconto.PerformLayout()
        Me.lay_PrComissao.ResumeLayout(False)
        Me.lay_PrComissao.PerformLayout()
        Me.lay_PrReducao_ST.ResumeLayout(False)
        Me.lay_PrReducao_ST.PerformLayout()
        Me.lay_PrReducao.ResumeLayout(False)
        Me.lay_PrReducao.PerformLayout()
        Me.lay_AliquotaIPI.ResumeLayout(False)
        Me.lay_AliquotaIPI.PerformLayout()
        Me.lay_PrMargem_ST.ResumeLayout(False)
        Me.lay_PrMargem_ST.PerformLayout()
        Me.lay_AliquotaICMS_ST.ResumeLayout(False)
        Me.lay_AliquotaICMS_ST.PerformLayout()
        Me.lay_Aliquota_ICMS.ResumeLayout(False)
        Me.lay_Aliquota_ICMS.PerformLayout()
        Me.lay_VlTotal_Moeda.ResumeLayout(False)
        Me.lay_VlTotal_Moeda.PerformLayout()
        Me.lay_VlTotal.ResumeLayout(False)
        Me.lay_VlTotal.PerformLayout()
        Me.lay_VlUnitario.ResumeLayout(False)
        Me.lay_VlUnitario.PerformLayout()
        Me.lay_VlUnitario_Moeda.ResumeLayout(False)
        Me.lay_VlUnitario_Moeda.PerformLayout()
        Me.lay_Quantidade.ResumeLayout(False)
        Me.lay_Quantidade.PerformLayout()
        Me.lay_Vendedor.ResumeLayout(False)
        Me.lay_Vendedor.PerformLayout()
        Me.lay_CME.ResumeLayout(False)
        Me.lay_CME.PerformLayout()
        Me.lay_Produto.ResumeLayout(False)
        Me.lay_Produto.PerformLayout()
        Me.lay_Item.ResumeLayout(False)
        Me.lay_Item.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
