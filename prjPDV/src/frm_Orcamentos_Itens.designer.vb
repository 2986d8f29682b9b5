Partial Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Orcamentos_Itens))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle54 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle56 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle57 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle58 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle59 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle60 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle61 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle62 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle63 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle64 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle65 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle66 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle67 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle68 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle69 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle70 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle71 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle72 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle73 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle74 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle75 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle76 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Loading = New MRG.Controls.UI.LoadingCircleToolStripMenuItem()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento_Informacoes_Adicionais = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ed_Usuario = New System.Windows.Forms.TextBox()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.ed_Orcamento = New System.Windows.Forms.TextBox()
        Me.ed_DtEmissao = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_Cliente = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Estoque = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Liquido_Item = New System.Windows.Forms.TextBox()
        Me.lbl_Tabela_Preco_Nome = New System.Windows.Forms.Label()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.btn_TabelaPreco = New System.Windows.Forms.Button()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.lbl_Lote = New System.Windows.Forms.Label()
        Me.btn_Lote = New System.Windows.Forms.Button()
        Me.txt_Lote = New System.Windows.Forms.TextBox()
        Me.lab_Motivo_VlUnitario = New System.Windows.Forms.Label()
        Me.txt_Motivo_VlUnitario = New System.Windows.Forms.TextBox()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.ed_VLIPI = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ed_VLICMS = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_AliquotaICMS = New System.Windows.Forms.TextBox()
        Me.lab_AliquotaICMS = New System.Windows.Forms.Label()
        Me.txt_AliquotaIPI = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ed_VlTotal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_VlUnitario = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.btn_Produto = New System.Windows.Forms.Button()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.ed_Item = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_ICMSSubst = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Liquido = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ed_TotalVl_Desconto = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_Produtos = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_IPI = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ed_TotalVl_ICMS = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_TotalQuantidade = New System.Windows.Forms.TextBox()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.txt_DtEntrega = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_Departamento = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btn_Departamento = New System.Windows.Forms.Button()
        Me.lbl_Departamento = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.txt_SubDepartamento = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btn_SubDepartamento = New System.Windows.Forms.Button()
        Me.lbl_SubDepartamento = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.txt_Almoxarifado = New System.Windows.Forms.TextBox()
        Me.lab_Almoxarifado = New System.Windows.Forms.Label()
        Me.btn_Almoxarifado = New System.Windows.Forms.Button()
        Me.lbl_Almoxarifado = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.lkb_Lote = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.txt_VlCusto = New System.Windows.Forms.TextBox()
        Me.lab_VlCusto = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lbl_Desconto_especial = New System.Windows.Forms.Label()
        Me.lbl_PrDesconto_Cascata = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.ed_VlTotal_Moeda = New System.Windows.Forms.TextBox()
        Me.lab_VlTotal_Moeda = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.txt_VlUnitario_Moeda = New System.Windows.Forms.TextBox()
        Me.lab_VlUnitario_Moeda = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl_NrAltura = New System.Windows.Forms.Label()
        Me.lbl_NrLargura = New System.Windows.Forms.Label()
        Me.lbl_NrMetro_Quadrado = New System.Windows.Forms.Label()
        Me.lbl_NrMetro_Quadrado_Calculado = New System.Windows.Forms.Label()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lay_Item = New System.Windows.Forms.Panel()
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_UltimosPedidos = New System.Windows.Forms.TabPage()
        Me.dgv_Ultimos_Orcamentos = New System.Windows.Forms.DataGridView()
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Ultimas_NF = New System.Windows.Forms.TabPage()
        Me.dgv_UltimaVenda = New System.Windows.Forms.DataGridView()
        Me.DS_ENTIDADE_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_ULTIMA_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tb_ContasReceber = New System.Windows.Forms.TabPage()
        Me.dgv_Contas_AReceber = New System.Windows.Forms.DataGridView()
        Me.CD_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_VENCIMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_PARCELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_DOCUMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_PARCELA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_SALDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_NOTA_FATURAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Credito = New System.Windows.Forms.TabPage()
        Me.ed_VlSaldo_Limite_Credito = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ed_VlLimite_Credito = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.dgv_Historico_Alteracoes = New System.Windows.Forms.DataGridView()
        Me.DT_CADASTRO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOGIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIMITE_ANTERIOR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIMITE_ATUAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Observacoes = New System.Windows.Forms.TabPage()
        Me.ed_Comentarios = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ed_OBSCliente = New System.Windows.Forms.TextBox()
        Me.tab_Pedidos_Cliente = New System.Windows.Forms.TabPage()
        Me.dgv_Orcamentos_Clientes = New System.Windows.Forms.DataGridView()
        Me.CD_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_EMISSAO_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_STATUS_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgv_Pedidos_Itens = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ITEM_ORCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tab_Ordens_Compra = New System.Windows.Forms.TabPage()
        Me.dgv_OrdemCompra = New System.Windows.Forms.DataGridView()
        Me.CD_ORDEM_COMPRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ENTIDADE_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_ENTREGA_OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dgv_Detalhamento = New System.Windows.Forms.DataGridView()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UNIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SUBDEPARTAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_DEPARTAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_IDENTIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_INTELIGENTE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO_MOEDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_MOEDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_LIQUIDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_BASE_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_BASE_ICMS_SUBST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ICMS_SUBST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_ENTREGA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOGIN_AUTORIZOU_DESCONTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_OBS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cancelado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.lay_Produto.SuspendLayout()
        Me.lay_Item.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_UltimosPedidos.SuspendLayout()
        CType(Me.dgv_Ultimos_Orcamentos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Ultimas_NF.SuspendLayout()
        CType(Me.dgv_UltimaVenda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tb_ContasReceber.SuspendLayout()
        CType(Me.dgv_Contas_AReceber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Credito.SuspendLayout()
        CType(Me.dgv_Historico_Alteracoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Observacoes.SuspendLayout()
        Me.tab_Pedidos_Cliente.SuspendLayout()
        CType(Me.dgv_Orcamentos_Clientes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Pedidos_Itens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_Ordens_Compra.SuspendLayout()
        CType(Me.dgv_OrdemCompra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.Loading, Me.btn_Historico_Alteracoes, Me.btn_Detalhamento})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1588, 25)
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
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Excluir.Text = "Cancelar Item"
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Imprimir.Visible = False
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
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'Loading
        '
        Me.Loading.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Loading.LoadingCircleControl.AccessibleName = "Loading"
        '
        '
        '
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
        Me.btn_Historico_Alteracoes.Visible = False
        '
        'btn_Detalhamento
        '
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio, Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto, Me.btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado, Me.ToolStripSeparator2, Me.btn_Detalhamento_Informacoes_Adicionais})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        Me.btn_Detalhamento.Visible = False
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Size = New System.Drawing.Size(441, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Text = "Atualizar Valor Unitário com Base no Custo Médio do Produto"
        '
        'btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto
        '
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Name = "btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto"
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Size = New System.Drawing.Size(441, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Text = "Atualizar Valor Unitário com Base no Valor de Venda Cadastro Produto"
        '
        'btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado
        '
        Me.btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Name = "btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado"
        Me.btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Size = New System.Drawing.Size(441, 22)
        Me.btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Text = "Atualizar Valor do Custo do Item Selecionado"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(438, 6)
        '
        'btn_Detalhamento_Informacoes_Adicionais
        '
        Me.btn_Detalhamento_Informacoes_Adicionais.Name = "btn_Detalhamento_Informacoes_Adicionais"
        Me.btn_Detalhamento_Informacoes_Adicionais.Size = New System.Drawing.Size(441, 22)
        Me.btn_Detalhamento_Informacoes_Adicionais.Text = "Informações Adicionais"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ed_Usuario)
        Me.GroupBox1.Controls.Add(Me.lbl_ID)
        Me.GroupBox1.Controls.Add(Me.ed_Orcamento)
        Me.GroupBox1.Controls.Add(Me.ed_DtEmissao)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.lbl_Cliente)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_Cliente)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1588, 74)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do Lançamento"
        '
        'ed_Usuario
        '
        Me.ed_Usuario.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Usuario.Location = New System.Drawing.Point(312, 25)
        Me.ed_Usuario.Name = "ed_Usuario"
        Me.ed_Usuario.Size = New System.Drawing.Size(295, 21)
        Me.ed_Usuario.TabIndex = 69
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(613, 28)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 68
        Me.lbl_ID.Text = "00000"
        '
        'ed_Orcamento
        '
        Me.ed_Orcamento.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Orcamento.Location = New System.Drawing.Point(128, 25)
        Me.ed_Orcamento.Name = "ed_Orcamento"
        Me.ed_Orcamento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Orcamento.TabIndex = 67
        Me.ed_Orcamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_DtEmissao
        '
        Me.ed_DtEmissao.BackColor = System.Drawing.SystemColors.Window
        Me.ed_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_DtEmissao.Location = New System.Drawing.Point(206, 25)
        Me.ed_DtEmissao.Name = "ed_DtEmissao"
        Me.ed_DtEmissao.Size = New System.Drawing.Size(100, 21)
        Me.ed_DtEmissao.TabIndex = 65
        Me.ed_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(312, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Usuário "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(203, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(83, 13)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "Data Emissão"
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(203, 53)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Cliente.TabIndex = 55
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(62, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Cliente"
        '
        'ed_Cliente
        '
        Me.ed_Cliente.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Cliente.Location = New System.Drawing.Point(128, 49)
        Me.ed_Cliente.Name = "ed_Cliente"
        Me.ed_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.ed_Cliente.TabIndex = 45
        Me.ed_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(31, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Lançamento"
        '
        'lbl_Estoque
        '
        Me.lbl_Estoque.AutoSize = True
        Me.lbl_Estoque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Estoque.Location = New System.Drawing.Point(215, 18)
        Me.lbl_Estoque.Name = "lbl_Estoque"
        Me.lbl_Estoque.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Estoque.TabIndex = 2
        Me.lbl_Estoque.Text = "ESTOQUE"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(50, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.TabIndex = 259
        Me.Label6.Text = "VL. Líquido"
        '
        'ed_VlTotal_Liquido_Item
        '
        Me.ed_VlTotal_Liquido_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Liquido_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Liquido_Item.Location = New System.Drawing.Point(128, 3)
        Me.ed_VlTotal_Liquido_Item.Name = "ed_VlTotal_Liquido_Item"
        Me.ed_VlTotal_Liquido_Item.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal_Liquido_Item.TabIndex = 13
        Me.ed_VlTotal_Liquido_Item.Text = "0,00"
        Me.ed_VlTotal_Liquido_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Tabela_Preco_Nome
        '
        Me.lbl_Tabela_Preco_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco_Nome.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Tabela_Preco_Nome.Name = "lbl_Tabela_Preco_Nome"
        Me.lbl_Tabela_Preco_Nome.Size = New System.Drawing.Size(421, 13)
        Me.lbl_Tabela_Preco_Nome.TabIndex = 12
        Me.lbl_Tabela_Preco_Nome.Text = "TABELA PRECO"
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(215, 3)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Tabela_Preco.TabIndex = 14
        Me.lbl_Tabela_Preco.Text = "CODIGO TABELA PRECO"
        Me.lbl_Tabela_Preco.Visible = False
        '
        'btn_TabelaPreco
        '
        Me.btn_TabelaPreco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaPreco.Location = New System.Drawing.Point(214, 2)
        Me.btn_TabelaPreco.Name = "btn_TabelaPreco"
        Me.btn_TabelaPreco.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaPreco.TabIndex = 8
        Me.btn_TabelaPreco.Text = "..."
        Me.btn_TabelaPreco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaPreco.UseVisualStyleBackColor = True
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(128, 3)
        Me.txt_OBS.MaxLength = 500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.Size = New System.Drawing.Size(581, 46)
        Me.txt_OBS.TabIndex = 30
        Me.txt_OBS.Tag = "tag_obs"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(38, 8)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 13)
        Me.Label24.TabIndex = 220
        Me.Label24.Tag = "tag_obs"
        Me.Label24.Text = "Observações"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(42, 7)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 13)
        Me.Label17.TabIndex = 119
        Me.Label17.Tag = "tag_prdesconto"
        Me.Label17.Text = "% Desconto"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(128, 3)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 16
        Me.txt_PrDesconto.Tag = "tag_prdesconto"
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(29, 7)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(79, 13)
        Me.Label30.TabIndex = 117
        Me.Label30.Tag = "tag_vldesconto"
        Me.Label30.Text = "Valor Desconto"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(128, 3)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 15
        Me.txt_VlDesconto.Tag = "tag_vldesconto"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Lote
        '
        Me.lbl_Lote.AutoSize = True
        Me.lbl_Lote.Enabled = False
        Me.lbl_Lote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Lote.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Lote.Name = "lbl_Lote"
        Me.lbl_Lote.Size = New System.Drawing.Size(34, 13)
        Me.lbl_Lote.TabIndex = 24
        Me.lbl_Lote.Text = "LOTE"
        '
        'btn_Lote
        '
        Me.btn_Lote.Enabled = False
        Me.btn_Lote.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Lote.Location = New System.Drawing.Point(188, 2)
        Me.btn_Lote.Name = "btn_Lote"
        Me.btn_Lote.Size = New System.Drawing.Size(25, 23)
        Me.btn_Lote.TabIndex = 22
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
        Me.txt_Lote.Location = New System.Drawing.Point(128, 3)
        Me.txt_Lote.Name = "txt_Lote"
        Me.txt_Lote.Size = New System.Drawing.Size(60, 21)
        Me.txt_Lote.TabIndex = 21
        Me.txt_Lote.Tag = "tag_lote"
        Me.txt_Lote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(247, 7)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(49, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 9
        Me.lab_Motivo_VlUnitario.Text = "Motivo "
        Me.lab_Motivo_VlUnitario.Visible = False
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(309, 3)
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(400, 21)
        Me.txt_Motivo_VlUnitario.TabIndex = 10
        Me.txt_Motivo_VlUnitario.Visible = False
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 6
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'ed_VLIPI
        '
        Me.ed_VLIPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VLIPI.Location = New System.Drawing.Point(128, 3)
        Me.ed_VLIPI.Name = "ed_VLIPI"
        Me.ed_VLIPI.Size = New System.Drawing.Size(86, 21)
        Me.ed_VLIPI.TabIndex = 18
        Me.ed_VLIPI.Tag = "tag_valoripi"
        Me.ed_VLIPI.Text = "0,00"
        Me.ed_VLIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(60, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 13)
        Me.Label5.TabIndex = 88
        Me.Label5.Tag = "tag_valoripi"
        Me.Label5.Text = "Valor IPI"
        '
        'ed_VLICMS
        '
        Me.ed_VLICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VLICMS.Location = New System.Drawing.Point(128, 3)
        Me.ed_VLICMS.Name = "ed_VLICMS"
        Me.ed_VLICMS.Size = New System.Drawing.Size(86, 21)
        Me.ed_VLICMS.TabIndex = 20
        Me.ed_VLICMS.Tag = "tag_valoricms"
        Me.ed_VLICMS.Text = "0,00"
        Me.ed_VLICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(49, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 86
        Me.Label11.Tag = "tag_valoricms"
        Me.Label11.Text = "Valor ICMS"
        '
        'txt_AliquotaICMS
        '
        Me.txt_AliquotaICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AliquotaICMS.Location = New System.Drawing.Point(128, 3)
        Me.txt_AliquotaICMS.Name = "txt_AliquotaICMS"
        Me.txt_AliquotaICMS.Size = New System.Drawing.Size(86, 21)
        Me.txt_AliquotaICMS.TabIndex = 19
        Me.txt_AliquotaICMS.Tag = "tag_aliquotaicms"
        Me.txt_AliquotaICMS.Text = "0,00"
        Me.txt_AliquotaICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_AliquotaICMS
        '
        Me.lab_AliquotaICMS.AutoSize = True
        Me.lab_AliquotaICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_AliquotaICMS.Location = New System.Drawing.Point(34, 7)
        Me.lab_AliquotaICMS.Name = "lab_AliquotaICMS"
        Me.lab_AliquotaICMS.Size = New System.Drawing.Size(74, 13)
        Me.lab_AliquotaICMS.TabIndex = 72
        Me.lab_AliquotaICMS.Tag = "tag_aliquotaicms"
        Me.lab_AliquotaICMS.Text = "Alíquota ICMS"
        '
        'txt_AliquotaIPI
        '
        Me.txt_AliquotaIPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AliquotaIPI.Location = New System.Drawing.Point(128, 3)
        Me.txt_AliquotaIPI.Name = "txt_AliquotaIPI"
        Me.txt_AliquotaIPI.Size = New System.Drawing.Size(86, 21)
        Me.txt_AliquotaIPI.TabIndex = 17
        Me.txt_AliquotaIPI.Tag = "tag_aliquotaipi"
        Me.txt_AliquotaIPI.Text = "0,00"
        Me.txt_AliquotaIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(45, 7)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 70
        Me.Label15.Tag = "tag_aliquotaipi"
        Me.Label15.Text = "Aliquota IPI"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(128, 3)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal.TabIndex = 11
        Me.ed_VlTotal.Text = "0,00"
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(25, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Vl. Total Item"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(40, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Vl. Unitário"
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.Location = New System.Drawing.Point(128, 3)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario.TabIndex = 7
        Me.txt_VlUnitario.Text = "0,00"
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(36, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Quantidade"
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(128, 3)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 5
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Produto
        '
        Me.lbl_Produto.AutoSize = True
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(61, 13)
        Me.lbl_Produto.TabIndex = 4
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(188, 2)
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
        Me.txt_Produto.Location = New System.Drawing.Point(128, 3)
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
        Me.txt_Produto.TabIndex = 2
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(128, 14)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(60, 21)
        Me.ed_Item.TabIndex = 1
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(73, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Item"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_ICMSSubst)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.ed_VlTotal_Liquido)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.StatusStrip1)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Desconto)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_Produtos)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_IPI)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.ed_TotalVl_ICMS)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.ed_TotalQuantidade)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox3.Location = New System.Drawing.Point(0, 665)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1588, 90)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Valores Totais Itens"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(214, 18)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(81, 13)
        Me.Label29.TabIndex = 126
        Me.Label29.Text = "VL. Icms Subst."
        '
        'ed_TotalVl_ICMSSubst
        '
        Me.ed_TotalVl_ICMSSubst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_ICMSSubst.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalVl_ICMSSubst.Location = New System.Drawing.Point(185, 34)
        Me.ed_TotalVl_ICMSSubst.Name = "ed_TotalVl_ICMSSubst"
        Me.ed_TotalVl_ICMSSubst.Size = New System.Drawing.Size(110, 21)
        Me.ed_TotalVl_ICMSSubst.TabIndex = 125
        Me.ed_TotalVl_ICMSSubst.Text = "0,00"
        Me.ed_TotalVl_ICMSSubst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(594, 18)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(58, 13)
        Me.Label33.TabIndex = 119
        Me.Label33.Text = "VL. Líquido"
        '
        'ed_VlTotal_Liquido
        '
        Me.ed_VlTotal_Liquido.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Liquido.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_VlTotal_Liquido.Location = New System.Drawing.Point(566, 34)
        Me.ed_VlTotal_Liquido.Name = "ed_VlTotal_Liquido"
        Me.ed_VlTotal_Liquido.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal_Liquido.TabIndex = 118
        Me.ed_VlTotal_Liquido.Text = "0,00"
        Me.ed_VlTotal_Liquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(403, 18)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 117
        Me.Label13.Text = "VL. Desconto"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 65)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1582, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ed_TotalVl_Desconto
        '
        Me.ed_TotalVl_Desconto.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Desconto.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalVl_Desconto.Location = New System.Drawing.Point(387, 34)
        Me.ed_TotalVl_Desconto.Name = "ed_TotalVl_Desconto"
        Me.ed_TotalVl_Desconto.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Desconto.TabIndex = 3
        Me.ed_TotalVl_Desconto.Text = "0,00"
        Me.ed_TotalVl_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(494, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(68, 13)
        Me.Label25.TabIndex = 82
        Me.Label25.Text = "VL. Produtos"
        '
        'ed_TotalVl_Produtos
        '
        Me.ed_TotalVl_Produtos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalVl_Produtos.Location = New System.Drawing.Point(476, 34)
        Me.ed_TotalVl_Produtos.Name = "ed_TotalVl_Produtos"
        Me.ed_TotalVl_Produtos.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_Produtos.TabIndex = 4
        Me.ed_TotalVl_Produtos.Text = "0,00"
        Me.ed_TotalVl_Produtos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(345, 18)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(39, 13)
        Me.Label23.TabIndex = 78
        Me.Label23.Text = "VL. IPI"
        '
        'ed_TotalVl_IPI
        '
        Me.ed_TotalVl_IPI.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_IPI.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalVl_IPI.Location = New System.Drawing.Point(298, 34)
        Me.ed_TotalVl_IPI.Name = "ed_TotalVl_IPI"
        Me.ed_TotalVl_IPI.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_IPI.TabIndex = 2
        Me.ed_TotalVl_IPI.Text = "0,00"
        Me.ed_TotalVl_IPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(132, 18)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 13)
        Me.Label22.TabIndex = 74
        Me.Label22.Text = "VL. ICMS"
        '
        'ed_TotalVl_ICMS
        '
        Me.ed_TotalVl_ICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalVl_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalVl_ICMS.Location = New System.Drawing.Point(96, 34)
        Me.ed_TotalVl_ICMS.Name = "ed_TotalVl_ICMS"
        Me.ed_TotalVl_ICMS.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalVl_ICMS.TabIndex = 1
        Me.ed_TotalVl_ICMS.Text = "0,00"
        Me.ed_TotalVl_ICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        'ed_TotalQuantidade
        '
        Me.ed_TotalQuantidade.BackColor = System.Drawing.SystemColors.Window
        Me.ed_TotalQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ed_TotalQuantidade.Location = New System.Drawing.Point(7, 34)
        Me.ed_TotalQuantidade.Name = "ed_TotalQuantidade"
        Me.ed_TotalQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.ed_TotalQuantidade.TabIndex = 0
        Me.ed_TotalQuantidade.Text = "0,00"
        Me.ed_TotalQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(500, 17)
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.Panel1.Controls.Add(Me.Panel17)
        Me.Panel1.Controls.Add(Me.Panel16)
        Me.Panel1.Controls.Add(Me.Panel15)
        Me.Panel1.Controls.Add(Me.Panel14)
        Me.Panel1.Controls.Add(Me.Panel13)
        Me.Panel1.Controls.Add(Me.Panel12)
        Me.Panel1.Controls.Add(Me.Panel18)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel20)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel19)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.lay_Produto)
        Me.Panel1.Controls.Add(Me.lay_Item)
        Me.Panel1.Controls.Add(Me.tab_Principal)
        Me.Panel1.Controls.Add(Me.stb_Usuarios)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 99)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1588, 316)
        Me.Panel1.TabIndex = 2
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.txt_OBS)
        Me.Panel17.Controls.Add(Me.Label24)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 513)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1091, 51)
        Me.Panel17.TabIndex = 18
        Me.Panel17.Tag = "tag_obs"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.txt_DtEntrega)
        Me.Panel16.Controls.Add(Me.Label8)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 489)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1091, 24)
        Me.Panel16.TabIndex = 17
        Me.Panel16.Tag = "tag_DtEntrega"
        '
        'txt_DtEntrega
        '
        Me.txt_DtEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEntrega.Location = New System.Drawing.Point(128, 3)
        Me.txt_DtEntrega.Name = "txt_DtEntrega"
        Me.txt_DtEntrega.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEntrega.TabIndex = 29
        Me.txt_DtEntrega.Tag = "tag_DtEntrega"
        Me.txt_DtEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label8.Location = New System.Drawing.Point(37, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 293
        Me.Label8.Tag = "tag_DtEntrega"
        Me.Label8.Text = "Data Entrega"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txt_Departamento)
        Me.Panel15.Controls.Add(Me.Label9)
        Me.Panel15.Controls.Add(Me.btn_Departamento)
        Me.Panel15.Controls.Add(Me.lbl_Departamento)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 465)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1091, 24)
        Me.Panel15.TabIndex = 16
        Me.Panel15.Tag = "tag_Departamento"
        '
        'txt_Departamento
        '
        Me.txt_Departamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Departamento.Location = New System.Drawing.Point(128, 3)
        Me.txt_Departamento.Name = "txt_Departamento"
        Me.txt_Departamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Departamento.TabIndex = 27
        Me.txt_Departamento.Tag = "tag_Departamento"
        Me.txt_Departamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(32, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 286
        Me.Label9.Tag = "tag_Departamento"
        Me.Label9.Text = "Departamento"
        '
        'btn_Departamento
        '
        Me.btn_Departamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Departamento.Location = New System.Drawing.Point(188, 2)
        Me.btn_Departamento.Name = "btn_Departamento"
        Me.btn_Departamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Departamento.TabIndex = 28
        Me.btn_Departamento.Tag = "tag_Departamento"
        Me.btn_Departamento.Text = "..."
        Me.btn_Departamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Departamento.UseVisualStyleBackColor = True
        '
        'lbl_Departamento
        '
        Me.lbl_Departamento.AutoSize = True
        Me.lbl_Departamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Departamento.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Departamento.Name = "lbl_Departamento"
        Me.lbl_Departamento.Size = New System.Drawing.Size(97, 13)
        Me.lbl_Departamento.TabIndex = 287
        Me.lbl_Departamento.Tag = ""
        Me.lbl_Departamento.Text = "DEPARTAMENTO"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.txt_SubDepartamento)
        Me.Panel14.Controls.Add(Me.Label20)
        Me.Panel14.Controls.Add(Me.btn_SubDepartamento)
        Me.Panel14.Controls.Add(Me.lbl_SubDepartamento)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 441)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1091, 24)
        Me.Panel14.TabIndex = 15
        Me.Panel14.Tag = "tag_SubDepartamento"
        '
        'txt_SubDepartamento
        '
        Me.txt_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubDepartamento.Location = New System.Drawing.Point(128, 3)
        Me.txt_SubDepartamento.Name = "txt_SubDepartamento"
        Me.txt_SubDepartamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubDepartamento.TabIndex = 25
        Me.txt_SubDepartamento.Tag = "tag_SubDepartamento"
        Me.txt_SubDepartamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(10, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(98, 13)
        Me.Label20.TabIndex = 290
        Me.Label20.Tag = "tag_SubDepartamento"
        Me.Label20.Text = "Sub-Departamento"
        '
        'btn_SubDepartamento
        '
        Me.btn_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubDepartamento.Location = New System.Drawing.Point(188, 2)
        Me.btn_SubDepartamento.Name = "btn_SubDepartamento"
        Me.btn_SubDepartamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubDepartamento.TabIndex = 26
        Me.btn_SubDepartamento.Tag = "tag_SubDepartamento"
        Me.btn_SubDepartamento.Text = "..."
        Me.btn_SubDepartamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubDepartamento.UseVisualStyleBackColor = True
        '
        'lbl_SubDepartamento
        '
        Me.lbl_SubDepartamento.AutoSize = True
        Me.lbl_SubDepartamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubDepartamento.Location = New System.Drawing.Point(215, 7)
        Me.lbl_SubDepartamento.Name = "lbl_SubDepartamento"
        Me.lbl_SubDepartamento.Size = New System.Drawing.Size(119, 13)
        Me.lbl_SubDepartamento.TabIndex = 291
        Me.lbl_SubDepartamento.Tag = ""
        Me.lbl_SubDepartamento.Text = "SUBDEPARTAMENTO"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.txt_Almoxarifado)
        Me.Panel13.Controls.Add(Me.lab_Almoxarifado)
        Me.Panel13.Controls.Add(Me.btn_Almoxarifado)
        Me.Panel13.Controls.Add(Me.lbl_Almoxarifado)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 417)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1091, 24)
        Me.Panel13.TabIndex = 14
        Me.Panel13.Tag = "tag_Almoxarifado"
        '
        'txt_Almoxarifado
        '
        Me.txt_Almoxarifado.Enabled = False
        Me.txt_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Almoxarifado.Location = New System.Drawing.Point(128, 3)
        Me.txt_Almoxarifado.Name = "txt_Almoxarifado"
        Me.txt_Almoxarifado.Size = New System.Drawing.Size(60, 21)
        Me.txt_Almoxarifado.TabIndex = 23
        Me.txt_Almoxarifado.Tag = "tag_Almoxarifado"
        Me.txt_Almoxarifado.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Almoxarifado
        '
        Me.lab_Almoxarifado.AutoSize = True
        Me.lab_Almoxarifado.Enabled = False
        Me.lab_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Almoxarifado.Location = New System.Drawing.Point(38, 7)
        Me.lab_Almoxarifado.Name = "lab_Almoxarifado"
        Me.lab_Almoxarifado.Size = New System.Drawing.Size(70, 13)
        Me.lab_Almoxarifado.TabIndex = 281
        Me.lab_Almoxarifado.Tag = "tag_Almoxarifado"
        Me.lab_Almoxarifado.Text = "Almoxarifado"
        '
        'btn_Almoxarifado
        '
        Me.btn_Almoxarifado.Enabled = False
        Me.btn_Almoxarifado.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Almoxarifado.Location = New System.Drawing.Point(188, 2)
        Me.btn_Almoxarifado.Name = "btn_Almoxarifado"
        Me.btn_Almoxarifado.Size = New System.Drawing.Size(25, 23)
        Me.btn_Almoxarifado.TabIndex = 24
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
        Me.lbl_Almoxarifado.Location = New System.Drawing.Point(215, 7)
        Me.lbl_Almoxarifado.Name = "lbl_Almoxarifado"
        Me.lbl_Almoxarifado.Size = New System.Drawing.Size(97, 13)
        Me.lbl_Almoxarifado.TabIndex = 282
        Me.lbl_Almoxarifado.Tag = ""
        Me.lbl_Almoxarifado.Text = "ALMOXARIFADO"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.lkb_Lote)
        Me.Panel12.Controls.Add(Me.txt_Lote)
        Me.Panel12.Controls.Add(Me.btn_Lote)
        Me.Panel12.Controls.Add(Me.lbl_Lote)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 393)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1091, 24)
        Me.Panel12.TabIndex = 13
        Me.Panel12.Tag = "tag_lote"
        '
        'lkb_Lote
        '
        Me.lkb_Lote.AutoSize = True
        Me.lkb_Lote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkb_Lote.Location = New System.Drawing.Point(83, 6)
        Me.lkb_Lote.Name = "lkb_Lote"
        Me.lkb_Lote.Size = New System.Drawing.Size(28, 13)
        Me.lkb_Lote.TabIndex = 183
        Me.lkb_Lote.Tag = "tag_lote"
        Me.lkb_Lote.Text = "Lote"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.txt_VlCusto)
        Me.Panel18.Controls.Add(Me.lab_VlCusto)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 369)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(1091, 24)
        Me.Panel18.TabIndex = 12
        Me.Panel18.Tag = "tag_valor_custo"
        '
        'txt_VlCusto
        '
        Me.txt_VlCusto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlCusto.Location = New System.Drawing.Point(128, 3)
        Me.txt_VlCusto.Name = "txt_VlCusto"
        Me.txt_VlCusto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlCusto.TabIndex = 20
        Me.txt_VlCusto.Tag = "tag_valor_custo"
        Me.txt_VlCusto.Text = "0,00"
        Me.txt_VlCusto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlCusto
        '
        Me.lab_VlCusto.AutoSize = True
        Me.lab_VlCusto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlCusto.Location = New System.Drawing.Point(49, 7)
        Me.lab_VlCusto.Name = "lab_VlCusto"
        Me.lab_VlCusto.Size = New System.Drawing.Size(62, 13)
        Me.lab_VlCusto.TabIndex = 86
        Me.lab_VlCusto.Tag = "tag_valor_custo"
        Me.lab_VlCusto.Text = "Valor Custo"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.ed_VLICMS)
        Me.Panel11.Controls.Add(Me.Label11)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 345)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1091, 24)
        Me.Panel11.TabIndex = 11
        Me.Panel11.Tag = "tag_valoricms"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.txt_AliquotaICMS)
        Me.Panel10.Controls.Add(Me.lab_AliquotaICMS)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 321)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1091, 24)
        Me.Panel10.TabIndex = 10
        Me.Panel10.Tag = "tag_aliquotaicms"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.ed_VLIPI)
        Me.Panel9.Controls.Add(Me.Label5)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 297)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1091, 24)
        Me.Panel9.TabIndex = 9
        Me.Panel9.Tag = "tag_valoripi"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.txt_AliquotaIPI)
        Me.Panel8.Controls.Add(Me.Label15)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 273)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1091, 24)
        Me.Panel8.TabIndex = 8
        Me.Panel8.Tag = "tag_aliquotaipi"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.lbl_Desconto_especial)
        Me.Panel7.Controls.Add(Me.lbl_PrDesconto_Cascata)
        Me.Panel7.Controls.Add(Me.txt_PrDesconto)
        Me.Panel7.Controls.Add(Me.Label17)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 249)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1091, 24)
        Me.Panel7.TabIndex = 7
        Me.Panel7.Tag = "tag_prdesconto"
        '
        'lbl_Desconto_especial
        '
        Me.lbl_Desconto_especial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Desconto_especial.Location = New System.Drawing.Point(475, 6)
        Me.lbl_Desconto_especial.Name = "lbl_Desconto_especial"
        Me.lbl_Desconto_especial.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Desconto_especial.TabIndex = 274
        Me.lbl_Desconto_especial.Text = "DESCONTO ESPECIAL"
        Me.lbl_Desconto_especial.Visible = False
        '
        'lbl_PrDesconto_Cascata
        '
        Me.lbl_PrDesconto_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata.Location = New System.Drawing.Point(226, 6)
        Me.lbl_PrDesconto_Cascata.Name = "lbl_PrDesconto_Cascata"
        Me.lbl_PrDesconto_Cascata.Size = New System.Drawing.Size(80, 13)
        Me.lbl_PrDesconto_Cascata.TabIndex = 261
        Me.lbl_PrDesconto_Cascata.Text = "0,00"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txt_VlDesconto)
        Me.Panel6.Controls.Add(Me.Label30)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 225)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1091, 24)
        Me.Panel6.TabIndex = 6
        Me.Panel6.Tag = "tag_vldesconto"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ed_VlTotal_Liquido_Item)
        Me.Panel5.Controls.Add(Me.lbl_Tabela_Preco)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 201)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1091, 24)
        Me.Panel5.TabIndex = 5
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.ed_VlTotal_Moeda)
        Me.Panel20.Controls.Add(Me.lab_VlTotal_Moeda)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 177)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1091, 24)
        Me.Panel20.TabIndex = 285
        Me.Panel20.Tag = "tag_VlTotal_Moeda"
        '
        'ed_VlTotal_Moeda
        '
        Me.ed_VlTotal_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Moeda.Location = New System.Drawing.Point(128, 3)
        Me.ed_VlTotal_Moeda.Name = "ed_VlTotal_Moeda"
        Me.ed_VlTotal_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlTotal_Moeda.TabIndex = 13
        Me.ed_VlTotal_Moeda.Tag = "tag_VlTotal_Moeda"
        Me.ed_VlTotal_Moeda.Text = "0,00"
        Me.ed_VlTotal_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlTotal_Moeda
        '
        Me.lab_VlTotal_Moeda.AutoSize = True
        Me.lab_VlTotal_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlTotal_Moeda.Location = New System.Drawing.Point(2, 7)
        Me.lab_VlTotal_Moeda.Name = "lab_VlTotal_Moeda"
        Me.lab_VlTotal_Moeda.Size = New System.Drawing.Size(106, 13)
        Me.lab_VlTotal_Moeda.TabIndex = 231
        Me.lab_VlTotal_Moeda.Tag = "tag_VlTotal_Moeda"
        Me.lab_VlTotal_Moeda.Text = "Vl. Total Item Moeda"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ed_VlTotal)
        Me.Panel4.Controls.Add(Me.Label12)
        Me.Panel4.Controls.Add(Me.lbl_Tabela_Preco_Nome)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 153)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1091, 24)
        Me.Panel4.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txt_VlUnitario)
        Me.Panel3.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.Panel3.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.btn_TabelaPreco)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 129)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1091, 24)
        Me.Panel3.TabIndex = 3
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.txt_VlUnitario_Moeda)
        Me.Panel19.Controls.Add(Me.lab_VlUnitario_Moeda)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 105)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(1091, 24)
        Me.Panel19.TabIndex = 284
        Me.Panel19.Tag = "tag_vlunitario_moeda"
        '
        'txt_VlUnitario_Moeda
        '
        Me.txt_VlUnitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario_Moeda.Location = New System.Drawing.Point(128, 3)
        Me.txt_VlUnitario_Moeda.Name = "txt_VlUnitario_Moeda"
        Me.txt_VlUnitario_Moeda.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario_Moeda.TabIndex = 9
        Me.txt_VlUnitario_Moeda.Tag = "tag_vlunitario_moeda"
        Me.txt_VlUnitario_Moeda.Text = "0,00"
        Me.txt_VlUnitario_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlUnitario_Moeda
        '
        Me.lab_VlUnitario_Moeda.AutoSize = True
        Me.lab_VlUnitario_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlUnitario_Moeda.Location = New System.Drawing.Point(14, 7)
        Me.lab_VlUnitario_Moeda.Name = "lab_VlUnitario_Moeda"
        Me.lab_VlUnitario_Moeda.Size = New System.Drawing.Size(94, 13)
        Me.lab_VlUnitario_Moeda.TabIndex = 230
        Me.lab_VlUnitario_Moeda.Tag = "tag_vlunitario_moeda"
        Me.lab_VlUnitario_Moeda.Text = "Vl. Unitário Moeda"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lbl_NrAltura)
        Me.Panel2.Controls.Add(Me.lbl_NrLargura)
        Me.Panel2.Controls.Add(Me.lbl_NrMetro_Quadrado)
        Me.Panel2.Controls.Add(Me.lbl_NrMetro_Quadrado_Calculado)
        Me.Panel2.Controls.Add(Me.txt_NrQuantidade)
        Me.Panel2.Controls.Add(Me.lbl_Unidade)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 81)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1091, 24)
        Me.Panel2.TabIndex = 2
        '
        'lbl_NrAltura
        '
        Me.lbl_NrAltura.AutoSize = True
        Me.lbl_NrAltura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrAltura.Location = New System.Drawing.Point(312, 7)
        Me.lbl_NrAltura.Name = "lbl_NrAltura"
        Me.lbl_NrAltura.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrAltura.TabIndex = 263
        Me.lbl_NrAltura.Text = "00000"
        Me.lbl_NrAltura.Visible = False
        '
        'lbl_NrLargura
        '
        Me.lbl_NrLargura.AutoSize = True
        Me.lbl_NrLargura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrLargura.Location = New System.Drawing.Point(402, 7)
        Me.lbl_NrLargura.Name = "lbl_NrLargura"
        Me.lbl_NrLargura.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrLargura.TabIndex = 264
        Me.lbl_NrLargura.Text = "00000"
        Me.lbl_NrLargura.Visible = False
        '
        'lbl_NrMetro_Quadrado
        '
        Me.lbl_NrMetro_Quadrado.AutoSize = True
        Me.lbl_NrMetro_Quadrado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrMetro_Quadrado.Location = New System.Drawing.Point(485, 7)
        Me.lbl_NrMetro_Quadrado.Name = "lbl_NrMetro_Quadrado"
        Me.lbl_NrMetro_Quadrado.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrMetro_Quadrado.TabIndex = 265
        Me.lbl_NrMetro_Quadrado.Text = "00000"
        Me.lbl_NrMetro_Quadrado.Visible = False
        '
        'lbl_NrMetro_Quadrado_Calculado
        '
        Me.lbl_NrMetro_Quadrado_Calculado.AutoSize = True
        Me.lbl_NrMetro_Quadrado_Calculado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrMetro_Quadrado_Calculado.Location = New System.Drawing.Point(556, 7)
        Me.lbl_NrMetro_Quadrado_Calculado.Name = "lbl_NrMetro_Quadrado_Calculado"
        Me.lbl_NrMetro_Quadrado_Calculado.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrMetro_Quadrado_Calculado.TabIndex = 266
        Me.lbl_NrMetro_Quadrado_Calculado.Text = "00000"
        Me.lbl_NrMetro_Quadrado_Calculado.Visible = False
        '
        'lay_Produto
        '
        Me.lay_Produto.Controls.Add(Me.Label21)
        Me.lay_Produto.Controls.Add(Me.txt_Produto)
        Me.lay_Produto.Controls.Add(Me.lbl_Produto)
        Me.lay_Produto.Controls.Add(Me.btn_Produto)
        Me.lay_Produto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Produto.Location = New System.Drawing.Point(0, 57)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Size = New System.Drawing.Size(1091, 24)
        Me.lay_Produto.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(56, 6)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(52, 13)
        Me.Label21.TabIndex = 182
        Me.Label21.Text = "Produto"
        '
        'lay_Item
        '
        Me.lay_Item.Controls.Add(Me.ed_Item)
        Me.lay_Item.Controls.Add(Me.lbl_Estoque)
        Me.lay_Item.Controls.Add(Me.Label3)
        Me.lay_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Item.Location = New System.Drawing.Point(0, 22)
        Me.lay_Item.Name = "lay_Item"
        Me.lay_Item.Size = New System.Drawing.Size(1091, 35)
        Me.lay_Item.TabIndex = 0
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_UltimosPedidos)
        Me.tab_Principal.Controls.Add(Me.tab_Ultimas_NF)
        Me.tab_Principal.Controls.Add(Me.tb_ContasReceber)
        Me.tab_Principal.Controls.Add(Me.tab_Credito)
        Me.tab_Principal.Controls.Add(Me.tab_Observacoes)
        Me.tab_Principal.Controls.Add(Me.tab_Pedidos_Cliente)
        Me.tab_Principal.Controls.Add(Me.tab_Ordens_Compra)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Right
        Me.tab_Principal.Location = New System.Drawing.Point(1091, 22)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(480, 552)
        Me.tab_Principal.TabIndex = 283
        '
        'tab_UltimosPedidos
        '
        Me.tab_UltimosPedidos.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_UltimosPedidos.Controls.Add(Me.dgv_Ultimos_Orcamentos)
        Me.tab_UltimosPedidos.Location = New System.Drawing.Point(4, 22)
        Me.tab_UltimosPedidos.Name = "tab_UltimosPedidos"
        Me.tab_UltimosPedidos.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_UltimosPedidos.Size = New System.Drawing.Size(472, 526)
        Me.tab_UltimosPedidos.TabIndex = 0
        Me.tab_UltimosPedidos.Text = "Últimos Orçamentos"
        '
        'dgv_Ultimos_Orcamentos
        '
        Me.dgv_Ultimos_Orcamentos.AllowUserToAddRows = False
        Me.dgv_Ultimos_Orcamentos.AllowUserToDeleteRows = False
        Me.dgv_Ultimos_Orcamentos.AllowUserToOrderColumns = True
        Me.dgv_Ultimos_Orcamentos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Ultimos_Orcamentos.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Ultimos_Orcamentos.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Ultimos_Orcamentos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS, Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS, Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS, Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS, Me.VL_TOTAL_ULTIMOS_ORCAMENTOS})
        Me.dgv_Ultimos_Orcamentos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Ultimos_Orcamentos.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Ultimos_Orcamentos.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Ultimos_Orcamentos.Name = "dgv_Ultimos_Orcamentos"
        Me.dgv_Ultimos_Orcamentos.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Ultimos_Orcamentos.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Ultimos_Orcamentos.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Ultimos_Orcamentos.RowTemplate.Height = 16
        Me.dgv_Ultimos_Orcamentos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Ultimos_Orcamentos.Size = New System.Drawing.Size(466, 520)
        Me.dgv_Ultimos_Orcamentos.TabIndex = 226
        '
        'DS_MATERIAL_ULTIMOS_ORCAMENTOS
        '
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle2
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.HeaderText = "Produto"
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.Name = "DS_MATERIAL_ULTIMOS_ORCAMENTOS"
        '
        'DT_EMISSAO_ULTIMOS_ORCAMENTOS
        '
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Format = "d"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle3
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.FillWeight = 129.813!
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.HeaderText = "Dt. Venda"
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.Name = "DT_EMISSAO_ULTIMOS_ORCAMENTOS"
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.Width = 70
        '
        'NR_QUANTIDADE_ULTIMOS_ORCAMENTOS
        '
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "N2"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle5
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.Name = "NR_QUANTIDADE_ULTIMOS_ORCAMENTOS"
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.Width = 75
        '
        'VL_UNITARIO_ULTIMOS_ORCAMENTOS
        '
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle17
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.Name = "VL_UNITARIO_ULTIMOS_ORCAMENTOS"
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.Width = 75
        '
        'VL_TOTAL_ULTIMOS_ORCAMENTOS
        '
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N2"
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle18
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS.HeaderText = "Vl.Total"
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS.Name = "VL_TOTAL_ULTIMOS_ORCAMENTOS"
        Me.VL_TOTAL_ULTIMOS_ORCAMENTOS.Width = 68
        '
        'tab_Ultimas_NF
        '
        Me.tab_Ultimas_NF.Controls.Add(Me.dgv_UltimaVenda)
        Me.tab_Ultimas_NF.Location = New System.Drawing.Point(4, 22)
        Me.tab_Ultimas_NF.Name = "tab_Ultimas_NF"
        Me.tab_Ultimas_NF.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Ultimas_NF.Size = New System.Drawing.Size(472, 526)
        Me.tab_Ultimas_NF.TabIndex = 5
        Me.tab_Ultimas_NF.Text = "Últimas NF"
        Me.tab_Ultimas_NF.UseVisualStyleBackColor = True
        '
        'dgv_UltimaVenda
        '
        Me.dgv_UltimaVenda.AllowUserToAddRows = False
        Me.dgv_UltimaVenda.AllowUserToDeleteRows = False
        Me.dgv_UltimaVenda.AllowUserToOrderColumns = True
        Me.dgv_UltimaVenda.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_UltimaVenda.BackgroundColor = System.Drawing.Color.White
        Me.dgv_UltimaVenda.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_UltimaVenda.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_ENTIDADE_ULTIMA_NF, Me.DT_EMISSAO_ULTIMA_NF, Me.NR_QUANTIDADE_ULTIMA_NF, Me.VL_UNITARIO_ULTIMA_NF, Me.VL_TOTAL_ULTIMA_NF, Me.DS_MATERIAL_ULTIMA_NF})
        Me.dgv_UltimaVenda.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_UltimaVenda.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_UltimaVenda.Location = New System.Drawing.Point(3, 3)
        Me.dgv_UltimaVenda.Name = "dgv_UltimaVenda"
        Me.dgv_UltimaVenda.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_UltimaVenda.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_UltimaVenda.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgv_UltimaVenda.RowTemplate.Height = 16
        Me.dgv_UltimaVenda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_UltimaVenda.Size = New System.Drawing.Size(466, 520)
        Me.dgv_UltimaVenda.TabIndex = 6
        '
        'DS_ENTIDADE_ULTIMA_NF
        '
        Me.DS_ENTIDADE_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE_ULTIMA_NF.DataPropertyName = "DS_ENTIDADE"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_ENTIDADE_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle6
        Me.DS_ENTIDADE_ULTIMA_NF.HeaderText = "Entidade"
        Me.DS_ENTIDADE_ULTIMA_NF.Name = "DS_ENTIDADE_ULTIMA_NF"
        '
        'DT_EMISSAO_ULTIMA_NF
        '
        Me.DT_EMISSAO_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ULTIMA_NF.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "d"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.DT_EMISSAO_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle7
        Me.DT_EMISSAO_ULTIMA_NF.FillWeight = 129.813!
        Me.DT_EMISSAO_ULTIMA_NF.HeaderText = "Dt. Venda"
        Me.DT_EMISSAO_ULTIMA_NF.Name = "DT_EMISSAO_ULTIMA_NF"
        Me.DT_EMISSAO_ULTIMA_NF.Width = 70
        '
        'NR_QUANTIDADE_ULTIMA_NF
        '
        Me.NR_QUANTIDADE_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ULTIMA_NF.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.NR_QUANTIDADE_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle4
        Me.NR_QUANTIDADE_ULTIMA_NF.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ULTIMA_NF.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ULTIMA_NF.Name = "NR_QUANTIDADE_ULTIMA_NF"
        Me.NR_QUANTIDADE_ULTIMA_NF.Width = 75
        '
        'VL_UNITARIO_ULTIMA_NF
        '
        Me.VL_UNITARIO_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ULTIMA_NF.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_UNITARIO_ULTIMA_NF.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ULTIMA_NF.Name = "VL_UNITARIO_ULTIMA_NF"
        Me.VL_UNITARIO_ULTIMA_NF.Width = 75
        '
        'VL_TOTAL_ULTIMA_NF
        '
        Me.VL_TOTAL_ULTIMA_NF.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "N2"
        Me.VL_TOTAL_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle14
        Me.VL_TOTAL_ULTIMA_NF.HeaderText = "Vl.Total"
        Me.VL_TOTAL_ULTIMA_NF.Name = "VL_TOTAL_ULTIMA_NF"
        Me.VL_TOTAL_ULTIMA_NF.Width = 68
        '
        'DS_MATERIAL_ULTIMA_NF
        '
        Me.DS_MATERIAL_ULTIMA_NF.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL_ULTIMA_NF.HeaderText = "DS_MATERIAL"
        Me.DS_MATERIAL_ULTIMA_NF.Name = "DS_MATERIAL_ULTIMA_NF"
        Me.DS_MATERIAL_ULTIMA_NF.Visible = False
        Me.DS_MATERIAL_ULTIMA_NF.Width = 101
        '
        'tb_ContasReceber
        '
        Me.tb_ContasReceber.Controls.Add(Me.dgv_Contas_AReceber)
        Me.tb_ContasReceber.Location = New System.Drawing.Point(4, 22)
        Me.tb_ContasReceber.Name = "tb_ContasReceber"
        Me.tb_ContasReceber.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_ContasReceber.Size = New System.Drawing.Size(472, 526)
        Me.tb_ContasReceber.TabIndex = 1
        Me.tb_ContasReceber.Text = "Contas Receber"
        Me.tb_ContasReceber.UseVisualStyleBackColor = True
        '
        'dgv_Contas_AReceber
        '
        Me.dgv_Contas_AReceber.AllowUserToAddRows = False
        Me.dgv_Contas_AReceber.AllowUserToDeleteRows = False
        Me.dgv_Contas_AReceber.AllowUserToOrderColumns = True
        Me.dgv_Contas_AReceber.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Contas_AReceber.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Contas_AReceber.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Contas_AReceber.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_LANCAMENTO, Me.DT_EMISSAO, Me.DT_VENCIMENTO, Me.NR_PARCELA, Me.NR_DOCUMENTO, Me.VL_PARCELA, Me.VL_SALDO, Me.CD_NOTA_FATURAMENTO})
        Me.dgv_Contas_AReceber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Contas_AReceber.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Contas_AReceber.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Contas_AReceber.Name = "dgv_Contas_AReceber"
        Me.dgv_Contas_AReceber.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Contas_AReceber.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Contas_AReceber.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgv_Contas_AReceber.RowTemplate.Height = 16
        Me.dgv_Contas_AReceber.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Contas_AReceber.Size = New System.Drawing.Size(466, 520)
        Me.dgv_Contas_AReceber.TabIndex = 107
        '
        'CD_LANCAMENTO
        '
        Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_LANCAMENTO.DefaultCellStyle = DataGridViewCellStyle11
        Me.CD_LANCAMENTO.HeaderText = "Cód."
        Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.Visible = False
        Me.CD_LANCAMENTO.Width = 56
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.Format = "d"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle12
        Me.DT_EMISSAO.FillWeight = 129.813!
        Me.DT_EMISSAO.HeaderText = "Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        Me.DT_EMISSAO.Width = 75
        '
        'DT_VENCIMENTO
        '
        Me.DT_VENCIMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_VENCIMENTO.DataPropertyName = "DT_VENCIMENTO"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.Format = "d"
        DataGridViewCellStyle16.NullValue = Nothing
        Me.DT_VENCIMENTO.DefaultCellStyle = DataGridViewCellStyle16
        Me.DT_VENCIMENTO.FillWeight = 121.0039!
        Me.DT_VENCIMENTO.HeaderText = "Vencimento"
        Me.DT_VENCIMENTO.Name = "DT_VENCIMENTO"
        Me.DT_VENCIMENTO.Width = 85
        '
        'NR_PARCELA
        '
        Me.NR_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELA.DataPropertyName = "NR_PARCELA"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELA.DefaultCellStyle = DataGridViewCellStyle13
        Me.NR_PARCELA.FillWeight = 47.70442!
        Me.NR_PARCELA.HeaderText = "PR"
        Me.NR_PARCELA.Name = "NR_PARCELA"
        Me.NR_PARCELA.Width = 30
        '
        'NR_DOCUMENTO
        '
        Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO.DataPropertyName = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.FillWeight = 133.8891!
        Me.NR_DOCUMENTO.HeaderText = "Doc."
        Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.Width = 50
        '
        'VL_PARCELA
        '
        Me.VL_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_PARCELA.DataPropertyName = "VL_PARCELA"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Format = "N2"
        DataGridViewCellStyle21.NullValue = Nothing
        Me.VL_PARCELA.DefaultCellStyle = DataGridViewCellStyle21
        Me.VL_PARCELA.FillWeight = 150.7209!
        Me.VL_PARCELA.HeaderText = "Parcela"
        Me.VL_PARCELA.Name = "VL_PARCELA"
        Me.VL_PARCELA.Width = 80
        '
        'VL_SALDO
        '
        Me.VL_SALDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.VL_SALDO.DataPropertyName = "VL_SALDO"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "N2"
        DataGridViewCellStyle15.NullValue = Nothing
        Me.VL_SALDO.DefaultCellStyle = DataGridViewCellStyle15
        Me.VL_SALDO.FillWeight = 72.69415!
        Me.VL_SALDO.HeaderText = "Vl. Saldo"
        Me.VL_SALDO.Name = "VL_SALDO"
        '
        'CD_NOTA_FATURAMENTO
        '
        Me.CD_NOTA_FATURAMENTO.DataPropertyName = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.HeaderText = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Name = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Visible = False
        Me.CD_NOTA_FATURAMENTO.Width = 161
        '
        'tab_Credito
        '
        Me.tab_Credito.Controls.Add(Me.ed_VlSaldo_Limite_Credito)
        Me.tab_Credito.Controls.Add(Me.Label19)
        Me.tab_Credito.Controls.Add(Me.ed_VlLimite_Credito)
        Me.tab_Credito.Controls.Add(Me.Label75)
        Me.tab_Credito.Controls.Add(Me.dgv_Historico_Alteracoes)
        Me.tab_Credito.Location = New System.Drawing.Point(4, 22)
        Me.tab_Credito.Name = "tab_Credito"
        Me.tab_Credito.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Credito.Size = New System.Drawing.Size(472, 526)
        Me.tab_Credito.TabIndex = 2
        Me.tab_Credito.Text = "Limite Crédito"
        Me.tab_Credito.UseVisualStyleBackColor = True
        '
        'ed_VlSaldo_Limite_Credito
        '
        Me.ed_VlSaldo_Limite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlSaldo_Limite_Credito.Location = New System.Drawing.Point(135, 259)
        Me.ed_VlSaldo_Limite_Credito.Name = "ed_VlSaldo_Limite_Credito"
        Me.ed_VlSaldo_Limite_Credito.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlSaldo_Limite_Credito.TabIndex = 217
        Me.ed_VlSaldo_Limite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(9, 263)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(101, 13)
        Me.Label19.TabIndex = 218
        Me.Label19.Text = "Saldo Limite Crédito"
        '
        'ed_VlLimite_Credito
        '
        Me.ed_VlLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlLimite_Credito.Location = New System.Drawing.Point(135, 235)
        Me.ed_VlLimite_Credito.Name = "ed_VlLimite_Credito"
        Me.ed_VlLimite_Credito.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlLimite_Credito.TabIndex = 215
        Me.ed_VlLimite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(11, 239)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(99, 13)
        Me.Label75.TabIndex = 216
        Me.Label75.Text = "Valor Limite Crédito"
        '
        'dgv_Historico_Alteracoes
        '
        Me.dgv_Historico_Alteracoes.AllowUserToAddRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToDeleteRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToOrderColumns = True
        Me.dgv_Historico_Alteracoes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Historico_Alteracoes.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Historico_Alteracoes.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DT_CADASTRO, Me.DS_LOGIN, Me.VL_LIMITE_ANTERIOR, Me.VL_LIMITE_ATUAL})
        Me.dgv_Historico_Alteracoes.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgv_Historico_Alteracoes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Historico_Alteracoes.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Historico_Alteracoes.Name = "dgv_Historico_Alteracoes"
        Me.dgv_Historico_Alteracoes.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Historico_Alteracoes.RowsDefaultCellStyle = DataGridViewCellStyle22
        Me.dgv_Historico_Alteracoes.RowTemplate.Height = 16
        Me.dgv_Historico_Alteracoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Historico_Alteracoes.Size = New System.Drawing.Size(466, 218)
        Me.dgv_Historico_Alteracoes.TabIndex = 10
        '
        'DT_CADASTRO
        '
        Me.DT_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_CADASTRO.DataPropertyName = "DT_CADASTRO"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle19.NullValue = Nothing
        Me.DT_CADASTRO.DefaultCellStyle = DataGridViewCellStyle19
        Me.DT_CADASTRO.FillWeight = 77.7769!
        Me.DT_CADASTRO.HeaderText = "Dt. Alteração"
        Me.DT_CADASTRO.Name = "DT_CADASTRO"
        '
        'DS_LOGIN
        '
        Me.DS_LOGIN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_LOGIN.DataPropertyName = "DS_LOGIN"
        Me.DS_LOGIN.HeaderText = "Usuário"
        Me.DS_LOGIN.Name = "DS_LOGIN"
        '
        'VL_LIMITE_ANTERIOR
        '
        Me.VL_LIMITE_ANTERIOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ANTERIOR.DataPropertyName = "VL_LIMITE_ANTERIOR"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ANTERIOR.DefaultCellStyle = DataGridViewCellStyle23
        Me.VL_LIMITE_ANTERIOR.HeaderText = "Vl. Limite Anterior"
        Me.VL_LIMITE_ANTERIOR.Name = "VL_LIMITE_ANTERIOR"
        '
        'VL_LIMITE_ATUAL
        '
        Me.VL_LIMITE_ATUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ATUAL.DataPropertyName = "VL_LIMITE_ATUAL"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ATUAL.DefaultCellStyle = DataGridViewCellStyle24
        Me.VL_LIMITE_ATUAL.HeaderText = "Vl. Limite Atual"
        Me.VL_LIMITE_ATUAL.Name = "VL_LIMITE_ATUAL"
        '
        'tab_Observacoes
        '
        Me.tab_Observacoes.Controls.Add(Me.ed_Comentarios)
        Me.tab_Observacoes.Controls.Add(Me.Label62)
        Me.tab_Observacoes.Controls.Add(Me.Label16)
        Me.tab_Observacoes.Controls.Add(Me.ed_OBSCliente)
        Me.tab_Observacoes.Location = New System.Drawing.Point(4, 22)
        Me.tab_Observacoes.Name = "tab_Observacoes"
        Me.tab_Observacoes.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Observacoes.Size = New System.Drawing.Size(472, 526)
        Me.tab_Observacoes.TabIndex = 3
        Me.tab_Observacoes.Text = "Observações"
        Me.tab_Observacoes.UseVisualStyleBackColor = True
        '
        'ed_Comentarios
        '
        Me.ed_Comentarios.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Comentarios.Location = New System.Drawing.Point(6, 151)
        Me.ed_Comentarios.MaxLength = 5000
        Me.ed_Comentarios.Multiline = True
        Me.ed_Comentarios.Name = "ed_Comentarios"
        Me.ed_Comentarios.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ed_Comentarios.Size = New System.Drawing.Size(458, 89)
        Me.ed_Comentarios.TabIndex = 179
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(3, 135)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(143, 13)
        Me.Label62.TabIndex = 181
        Me.Label62.Text = "Comentários Sobre o Cliente"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(3, 53)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(145, 13)
        Me.Label16.TabIndex = 180
        Me.Label16.Text = "Observações sobre o Cliente"
        '
        'ed_OBSCliente
        '
        Me.ed_OBSCliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_OBSCliente.Location = New System.Drawing.Point(6, 69)
        Me.ed_OBSCliente.MaxLength = 500
        Me.ed_OBSCliente.Multiline = True
        Me.ed_OBSCliente.Name = "ed_OBSCliente"
        Me.ed_OBSCliente.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ed_OBSCliente.Size = New System.Drawing.Size(458, 50)
        Me.ed_OBSCliente.TabIndex = 178
        '
        'tab_Pedidos_Cliente
        '
        Me.tab_Pedidos_Cliente.Controls.Add(Me.dgv_Orcamentos_Clientes)
        Me.tab_Pedidos_Cliente.Controls.Add(Me.dgv_Pedidos_Itens)
        Me.tab_Pedidos_Cliente.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pedidos_Cliente.Name = "tab_Pedidos_Cliente"
        Me.tab_Pedidos_Cliente.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pedidos_Cliente.Size = New System.Drawing.Size(472, 526)
        Me.tab_Pedidos_Cliente.TabIndex = 4
        Me.tab_Pedidos_Cliente.Text = "Últimos Orç. do Cliente"
        Me.tab_Pedidos_Cliente.UseVisualStyleBackColor = True
        '
        'dgv_Orcamentos_Clientes
        '
        Me.dgv_Orcamentos_Clientes.AllowUserToAddRows = False
        Me.dgv_Orcamentos_Clientes.AllowUserToDeleteRows = False
        Me.dgv_Orcamentos_Clientes.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Orcamentos_Clientes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Orcamentos_Clientes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ORCAMENTO, Me.DT_EMISSAO_ORCAMENTO, Me.DS_STATUS_ORCAMENTO, Me.VL_TOTAL_ORCAMENTO})
        Me.dgv_Orcamentos_Clientes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Orcamentos_Clientes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Orcamentos_Clientes.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Orcamentos_Clientes.MultiSelect = False
        Me.dgv_Orcamentos_Clientes.Name = "dgv_Orcamentos_Clientes"
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Orcamentos_Clientes.RowsDefaultCellStyle = DataGridViewCellStyle25
        Me.dgv_Orcamentos_Clientes.RowTemplate.Height = 16
        Me.dgv_Orcamentos_Clientes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Orcamentos_Clientes.Size = New System.Drawing.Size(466, 398)
        Me.dgv_Orcamentos_Clientes.TabIndex = 107
        '
        'CD_ORCAMENTO
        '
        Me.CD_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ORCAMENTO.DataPropertyName = "CD_ORCAMENTO"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle26
        Me.CD_ORCAMENTO.FillWeight = 10.15228!
        Me.CD_ORCAMENTO.HeaderText = "Cód."
        Me.CD_ORCAMENTO.Name = "CD_ORCAMENTO"
        Me.CD_ORCAMENTO.Width = 75
        '
        'DT_EMISSAO_ORCAMENTO
        '
        Me.DT_EMISSAO_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ORCAMENTO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.Format = "d"
        DataGridViewCellStyle27.NullValue = Nothing
        Me.DT_EMISSAO_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle27
        Me.DT_EMISSAO_ORCAMENTO.HeaderText = "Emissão"
        Me.DT_EMISSAO_ORCAMENTO.Name = "DT_EMISSAO_ORCAMENTO"
        '
        'DS_STATUS_ORCAMENTO
        '
        Me.DS_STATUS_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_STATUS_ORCAMENTO.DataPropertyName = "DS_STATUS"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_STATUS_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle28
        Me.DS_STATUS_ORCAMENTO.HeaderText = "Status"
        Me.DS_STATUS_ORCAMENTO.Name = "DS_STATUS_ORCAMENTO"
        '
        'VL_TOTAL_ORCAMENTO
        '
        Me.VL_TOTAL_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ORCAMENTO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle29
        Me.VL_TOTAL_ORCAMENTO.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ORCAMENTO.Name = "VL_TOTAL_ORCAMENTO"
        Me.VL_TOTAL_ORCAMENTO.Width = 125
        '
        'dgv_Pedidos_Itens
        '
        Me.dgv_Pedidos_Itens.AllowUserToAddRows = False
        Me.dgv_Pedidos_Itens.AllowUserToDeleteRows = False
        Me.dgv_Pedidos_Itens.AllowUserToOrderColumns = True
        Me.dgv_Pedidos_Itens.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pedidos_Itens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pedidos_Itens.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pedidos_Itens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM_ORCAMENTO, Me.CD_MATERIAL_ITEM_ORCAMENTO, Me.DS_MATERIAL_ITEM_ORCAMENTO, Me.NR_QUANTIDADE_ITEM_ORCAMENTO, Me.VL_UNITARIO_ITEM_ORCAMENTO, Me.VL_TOTAL_ITEM_ORCAMENTO})
        Me.dgv_Pedidos_Itens.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgv_Pedidos_Itens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pedidos_Itens.Location = New System.Drawing.Point(3, 401)
        Me.dgv_Pedidos_Itens.MultiSelect = False
        Me.dgv_Pedidos_Itens.Name = "dgv_Pedidos_Itens"
        Me.dgv_Pedidos_Itens.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pedidos_Itens.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pedidos_Itens.RowsDefaultCellStyle = DataGridViewCellStyle20
        Me.dgv_Pedidos_Itens.RowTemplate.Height = 16
        Me.dgv_Pedidos_Itens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pedidos_Itens.Size = New System.Drawing.Size(466, 122)
        Me.dgv_Pedidos_Itens.TabIndex = 106
        '
        'CD_ITEM_ORCAMENTO
        '
        Me.CD_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM_ORCAMENTO.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle47
        Me.CD_ITEM_ORCAMENTO.FillWeight = 47.70442!
        Me.CD_ITEM_ORCAMENTO.HeaderText = "Item"
        Me.CD_ITEM_ORCAMENTO.Name = "CD_ITEM_ORCAMENTO"
        Me.CD_ITEM_ORCAMENTO.Width = 40
        '
        'CD_MATERIAL_ITEM_ORCAMENTO
        '
        Me.CD_MATERIAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL_ITEM_ORCAMENTO.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle48
        Me.CD_MATERIAL_ITEM_ORCAMENTO.HeaderText = "Cód."
        Me.CD_MATERIAL_ITEM_ORCAMENTO.Name = "CD_MATERIAL_ITEM_ORCAMENTO"
        Me.CD_MATERIAL_ITEM_ORCAMENTO.Width = 40
        '
        'DS_MATERIAL_ITEM_ORCAMENTO
        '
        Me.DS_MATERIAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL_ITEM_ORCAMENTO.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle49.Format = "d"
        DataGridViewCellStyle49.NullValue = Nothing
        Me.DS_MATERIAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle49
        Me.DS_MATERIAL_ITEM_ORCAMENTO.FillWeight = 129.813!
        Me.DS_MATERIAL_ITEM_ORCAMENTO.HeaderText = "Produto"
        Me.DS_MATERIAL_ITEM_ORCAMENTO.Name = "DS_MATERIAL_ITEM_ORCAMENTO"
        '
        'NR_QUANTIDADE_ITEM_ORCAMENTO
        '
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle50.Format = "N2"
        DataGridViewCellStyle50.NullValue = Nothing
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle50
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.HeaderText = "Quant."
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.Name = "NR_QUANTIDADE_ITEM_ORCAMENTO"
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.Width = 80
        '
        'VL_UNITARIO_ITEM_ORCAMENTO
        '
        Me.VL_UNITARIO_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ITEM_ORCAMENTO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle51
        Me.VL_UNITARIO_ITEM_ORCAMENTO.HeaderText = "Vl. Unit."
        Me.VL_UNITARIO_ITEM_ORCAMENTO.Name = "VL_UNITARIO_ITEM_ORCAMENTO"
        Me.VL_UNITARIO_ITEM_ORCAMENTO.Width = 80
        '
        'VL_TOTAL_ITEM_ORCAMENTO
        '
        Me.VL_TOTAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ITEM_ORCAMENTO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle52.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle52
        Me.VL_TOTAL_ITEM_ORCAMENTO.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ITEM_ORCAMENTO.Name = "VL_TOTAL_ITEM_ORCAMENTO"
        '
        'tab_Ordens_Compra
        '
        Me.tab_Ordens_Compra.Controls.Add(Me.dgv_OrdemCompra)
        Me.tab_Ordens_Compra.Location = New System.Drawing.Point(4, 22)
        Me.tab_Ordens_Compra.Name = "tab_Ordens_Compra"
        Me.tab_Ordens_Compra.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Ordens_Compra.Size = New System.Drawing.Size(472, 526)
        Me.tab_Ordens_Compra.TabIndex = 6
        Me.tab_Ordens_Compra.Text = "Ordens de Compra"
        Me.tab_Ordens_Compra.UseVisualStyleBackColor = True
        '
        'dgv_OrdemCompra
        '
        Me.dgv_OrdemCompra.AllowUserToAddRows = False
        Me.dgv_OrdemCompra.AllowUserToDeleteRows = False
        Me.dgv_OrdemCompra.AllowUserToOrderColumns = True
        Me.dgv_OrdemCompra.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_OrdemCompra.BackgroundColor = System.Drawing.Color.White
        Me.dgv_OrdemCompra.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgv_OrdemCompra.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ORDEM_COMPRA, Me.CD_ENTIDADE_OC, Me.DS_ENTIDADE_OC, Me.CD_MATERIAL_OC, Me.DS_MATERIAL_OC, Me.NR_QUANTIDADE_OC, Me.DT_ENTREGA_OC})
        Me.dgv_OrdemCompra.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_OrdemCompra.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_OrdemCompra.Location = New System.Drawing.Point(3, 3)
        Me.dgv_OrdemCompra.Name = "dgv_OrdemCompra"
        DataGridViewCellStyle53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_OrdemCompra.RowsDefaultCellStyle = DataGridViewCellStyle53
        Me.dgv_OrdemCompra.RowTemplate.Height = 16
        Me.dgv_OrdemCompra.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_OrdemCompra.Size = New System.Drawing.Size(466, 520)
        Me.dgv_OrdemCompra.TabIndex = 26
        '
        'CD_ORDEM_COMPRA
        '
        Me.CD_ORDEM_COMPRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ORDEM_COMPRA.DataPropertyName = "CD_ORDEM_COMPRA"
        DataGridViewCellStyle54.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ORDEM_COMPRA.DefaultCellStyle = DataGridViewCellStyle54
        Me.CD_ORDEM_COMPRA.HeaderText = "Cód OC"
        Me.CD_ORDEM_COMPRA.Name = "CD_ORDEM_COMPRA"
        Me.CD_ORDEM_COMPRA.ReadOnly = True
        Me.CD_ORDEM_COMPRA.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CD_ORDEM_COMPRA.Width = 50
        '
        'CD_ENTIDADE_OC
        '
        Me.CD_ENTIDADE_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE_OC.DataPropertyName = "CD_ENTIDADE"
        DataGridViewCellStyle55.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ENTIDADE_OC.DefaultCellStyle = DataGridViewCellStyle55
        Me.CD_ENTIDADE_OC.FillWeight = 99.61089!
        Me.CD_ENTIDADE_OC.HeaderText = "Cód."
        Me.CD_ENTIDADE_OC.Name = "CD_ENTIDADE_OC"
        Me.CD_ENTIDADE_OC.ReadOnly = True
        Me.CD_ENTIDADE_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CD_ENTIDADE_OC.Width = 40
        '
        'DS_ENTIDADE_OC
        '
        Me.DS_ENTIDADE_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ENTIDADE_OC.DataPropertyName = "DS_ENTIDADE"
        DataGridViewCellStyle56.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_ENTIDADE_OC.DefaultCellStyle = DataGridViewCellStyle56
        Me.DS_ENTIDADE_OC.FillWeight = 101.3031!
        Me.DS_ENTIDADE_OC.HeaderText = "Fornecedor"
        Me.DS_ENTIDADE_OC.Name = "DS_ENTIDADE_OC"
        Me.DS_ENTIDADE_OC.ReadOnly = True
        Me.DS_ENTIDADE_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DS_ENTIDADE_OC.Width = 65
        '
        'CD_MATERIAL_OC
        '
        Me.CD_MATERIAL_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL_OC.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle57.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL_OC.DefaultCellStyle = DataGridViewCellStyle57
        Me.CD_MATERIAL_OC.FillWeight = 99.45695!
        Me.CD_MATERIAL_OC.HeaderText = "Cód."
        Me.CD_MATERIAL_OC.Name = "CD_MATERIAL_OC"
        Me.CD_MATERIAL_OC.ReadOnly = True
        Me.CD_MATERIAL_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CD_MATERIAL_OC.Width = 40
        '
        'DS_MATERIAL_OC
        '
        Me.DS_MATERIAL_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_MATERIAL_OC.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle58.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_MATERIAL_OC.DefaultCellStyle = DataGridViewCellStyle58
        Me.DS_MATERIAL_OC.FillWeight = 99.62901!
        Me.DS_MATERIAL_OC.HeaderText = "Produto"
        Me.DS_MATERIAL_OC.Name = "DS_MATERIAL_OC"
        Me.DS_MATERIAL_OC.ReadOnly = True
        Me.DS_MATERIAL_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DS_MATERIAL_OC.Width = 65
        '
        'NR_QUANTIDADE_OC
        '
        Me.NR_QUANTIDADE_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_OC.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle59.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle59.Format = "N2"
        Me.NR_QUANTIDADE_OC.DefaultCellStyle = DataGridViewCellStyle59
        Me.NR_QUANTIDADE_OC.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_OC.Name = "NR_QUANTIDADE_OC"
        Me.NR_QUANTIDADE_OC.ReadOnly = True
        Me.NR_QUANTIDADE_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NR_QUANTIDADE_OC.Width = 75
        '
        'DT_ENTREGA_OC
        '
        Me.DT_ENTREGA_OC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_ENTREGA_OC.DataPropertyName = "DT_ENTREGA"
        DataGridViewCellStyle60.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DT_ENTREGA_OC.DefaultCellStyle = DataGridViewCellStyle60
        Me.DT_ENTREGA_OC.HeaderText = "Dt. Entrega"
        Me.DT_ENTREGA_OC.Name = "DT_ENTREGA_OC"
        Me.DT_ENTREGA_OC.ReadOnly = True
        Me.DT_ENTREGA_OC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DT_ENTREGA_OC.Width = 90
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1571, 22)
        Me.stb_Usuarios.TabIndex = 0
        Me.stb_Usuarios.Text = "StatusStrip1"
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
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_MATERIAL, Me.DS_MATERIAL, Me.DS_UNIDADE, Me.DS_SUBDEPARTAMENTO, Me.DS_DEPARTAMENTO, Me.CD_IDENTIFICACAO, Me.CD_INTELIGENTE, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_UNITARIO_MOEDA, Me.VL_DESCONTO, Me.VL_TOTAL, Me.VL_TOTAL_MOEDA, Me.VL_LIQUIDO, Me.VL_BASE_ICMS, Me.VL_ICMS, Me.VL_BASE_ICMS_SUBST, Me.VL_ICMS_SUBST, Me.DT_ENTREGA, Me.CD_ID, Me.DS_LOGIN_AUTORIZOU_DESCONTO, Me.DS_OBS, Me.Cancelado})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 415)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle61.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = DataGridViewCellStyle61
        Me.dgv_Detalhamento.RowTemplate.Height = 16
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(1588, 250)
        Me.dgv_Detalhamento.TabIndex = 3
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle62.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle62
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 40
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle63.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle63
        Me.CD_MATERIAL.HeaderText = "Cód."
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        Me.CD_MATERIAL.Width = 40
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle64.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle64.Format = "d"
        DataGridViewCellStyle64.NullValue = Nothing
        Me.DS_MATERIAL.DefaultCellStyle = DataGridViewCellStyle64
        Me.DS_MATERIAL.FillWeight = 111.813!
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
        'DS_SUBDEPARTAMENTO
        '
        Me.DS_SUBDEPARTAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_SUBDEPARTAMENTO.DataPropertyName = "DS_SUBDEPARTAMENTO"
        Me.DS_SUBDEPARTAMENTO.HeaderText = "Sub-Depart."
        Me.DS_SUBDEPARTAMENTO.Name = "DS_SUBDEPARTAMENTO"
        Me.DS_SUBDEPARTAMENTO.Width = 125
        '
        'DS_DEPARTAMENTO
        '
        Me.DS_DEPARTAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_DEPARTAMENTO.DataPropertyName = "DS_DEPARTAMENTO"
        Me.DS_DEPARTAMENTO.HeaderText = "Departamento"
        Me.DS_DEPARTAMENTO.Name = "DS_DEPARTAMENTO"
        Me.DS_DEPARTAMENTO.Width = 125
        '
        'CD_IDENTIFICACAO
        '
        Me.CD_IDENTIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IDENTIFICACAO.DataPropertyName = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.HeaderText = "Cód. Identificação"
        Me.CD_IDENTIFICACAO.Name = "CD_IDENTIFICACAO"
        Me.CD_IDENTIFICACAO.Width = 125
        '
        'CD_INTELIGENTE
        '
        Me.CD_INTELIGENTE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_INTELIGENTE.DataPropertyName = "CD_INTELIGENTE"
        Me.CD_INTELIGENTE.HeaderText = "Cód. Inteligente"
        Me.CD_INTELIGENTE.Name = "CD_INTELIGENTE"
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle65.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle65.Format = "N2"
        DataGridViewCellStyle65.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle65
        Me.NR_QUANTIDADE.FillWeight = 77.7769!
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle66.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle66
        Me.VL_UNITARIO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        '
        'VL_UNITARIO_MOEDA
        '
        Me.VL_UNITARIO_MOEDA.DataPropertyName = "VL_UNITARIO_MOEDA"
        DataGridViewCellStyle67.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_MOEDA.DefaultCellStyle = DataGridViewCellStyle67
        Me.VL_UNITARIO_MOEDA.HeaderText = "Vl. Unit. Moeda"
        Me.VL_UNITARIO_MOEDA.Name = "VL_UNITARIO_MOEDA"
        Me.VL_UNITARIO_MOEDA.Visible = False
        Me.VL_UNITARIO_MOEDA.Width = 105
        '
        'VL_DESCONTO
        '
        Me.VL_DESCONTO.DataPropertyName = "VL_DESCONTO"
        DataGridViewCellStyle68.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_DESCONTO.DefaultCellStyle = DataGridViewCellStyle68
        Me.VL_DESCONTO.HeaderText = "Vl. Desconto"
        Me.VL_DESCONTO.Name = "VL_DESCONTO"
        Me.VL_DESCONTO.Width = 92
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle69.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle69
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        '
        'VL_TOTAL_MOEDA
        '
        Me.VL_TOTAL_MOEDA.DataPropertyName = "VL_TOTAL_MOEDA"
        DataGridViewCellStyle70.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_MOEDA.DefaultCellStyle = DataGridViewCellStyle70
        Me.VL_TOTAL_MOEDA.HeaderText = "Vl. Total Moeda"
        Me.VL_TOTAL_MOEDA.Name = "VL_TOTAL_MOEDA"
        Me.VL_TOTAL_MOEDA.Visible = False
        Me.VL_TOTAL_MOEDA.Width = 106
        '
        'VL_LIQUIDO
        '
        Me.VL_LIQUIDO.DataPropertyName = "VL_LIQUIDO"
        DataGridViewCellStyle71.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle71
        Me.VL_LIQUIDO.HeaderText = "Vl. Liquido"
        Me.VL_LIQUIDO.Name = "VL_LIQUIDO"
        Me.VL_LIQUIDO.Width = 80
        '
        'VL_BASE_ICMS
        '
        Me.VL_BASE_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_BASE_ICMS.DataPropertyName = "VL_BASE_ICMS"
        DataGridViewCellStyle72.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_BASE_ICMS.DefaultCellStyle = DataGridViewCellStyle72
        Me.VL_BASE_ICMS.HeaderText = "Vl. Base ICMS"
        Me.VL_BASE_ICMS.Name = "VL_BASE_ICMS"
        Me.VL_BASE_ICMS.ReadOnly = True
        Me.VL_BASE_ICMS.Width = 80
        '
        'VL_ICMS
        '
        Me.VL_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ICMS.DataPropertyName = "VL_ICMS"
        DataGridViewCellStyle73.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ICMS.DefaultCellStyle = DataGridViewCellStyle73
        Me.VL_ICMS.HeaderText = "Vl. ICMS"
        Me.VL_ICMS.Name = "VL_ICMS"
        Me.VL_ICMS.ReadOnly = True
        Me.VL_ICMS.Width = 80
        '
        'VL_BASE_ICMS_SUBST
        '
        Me.VL_BASE_ICMS_SUBST.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_BASE_ICMS_SUBST.DataPropertyName = "VL_BASE_ICMS_SUBST"
        DataGridViewCellStyle74.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_BASE_ICMS_SUBST.DefaultCellStyle = DataGridViewCellStyle74
        Me.VL_BASE_ICMS_SUBST.HeaderText = "Vl. Base ICMS ST"
        Me.VL_BASE_ICMS_SUBST.Name = "VL_BASE_ICMS_SUBST"
        Me.VL_BASE_ICMS_SUBST.ReadOnly = True
        Me.VL_BASE_ICMS_SUBST.Width = 80
        '
        'VL_ICMS_SUBST
        '
        Me.VL_ICMS_SUBST.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ICMS_SUBST.DataPropertyName = "VL_ICMS_SUBST"
        DataGridViewCellStyle75.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ICMS_SUBST.DefaultCellStyle = DataGridViewCellStyle75
        Me.VL_ICMS_SUBST.HeaderText = "Vl. ICMS ST"
        Me.VL_ICMS_SUBST.Name = "VL_ICMS_SUBST"
        Me.VL_ICMS_SUBST.ReadOnly = True
        Me.VL_ICMS_SUBST.Width = 80
        '
        'DT_ENTREGA
        '
        Me.DT_ENTREGA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_ENTREGA.DataPropertyName = "DT_ENTREGA"
        DataGridViewCellStyle76.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle76.Format = "d"
        Me.DT_ENTREGA.DefaultCellStyle = DataGridViewCellStyle76
        Me.DT_ENTREGA.HeaderText = "Data Entrega"
        Me.DT_ENTREGA.Name = "DT_ENTREGA"
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 63
        '
        'DS_LOGIN_AUTORIZOU_DESCONTO
        '
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.DataPropertyName = "DS_LOGIN_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.HeaderText = "Usuário Aut"
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.Name = "DS_LOGIN_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.ReadOnly = True
        '
        'DS_OBS
        '
        Me.DS_OBS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_OBS.DataPropertyName = "DS_OBS"
        Me.DS_OBS.FillWeight = 200.0!
        Me.DS_OBS.HeaderText = "Observação"
        Me.DS_OBS.Name = "DS_OBS"
        Me.DS_OBS.Width = 200
        '
        'Cancelado
        '
        Me.Cancelado.DataPropertyName = "Cancelado"
        Me.Cancelado.HeaderText = "Cancelado"
        Me.Cancelado.Name = "Cancelado"
        Me.Cancelado.Width = 82
        '
        'frm_Orcamentos_Itens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1588, 755)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Orcamentos_Itens"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Lançamento Itens Orçamento de Venda"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.lay_Produto.ResumeLayout(False)
        Me.lay_Produto.PerformLayout()
        Me.lay_Item.ResumeLayout(False)
        Me.lay_Item.PerformLayout()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_UltimosPedidos.ResumeLayout(False)
        CType(Me.dgv_Ultimos_Orcamentos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Ultimas_NF.ResumeLayout(False)
        CType(Me.dgv_UltimaVenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tb_ContasReceber.ResumeLayout(False)
        CType(Me.dgv_Contas_AReceber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Credito.ResumeLayout(False)
        Me.tab_Credito.PerformLayout()
        CType(Me.dgv_Historico_Alteracoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Observacoes.ResumeLayout(False)
        Me.tab_Observacoes.PerformLayout()
        Me.tab_Pedidos_Cliente.ResumeLayout(False)
        CType(Me.dgv_Orcamentos_Clientes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Pedidos_Itens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Ordens_Compra.ResumeLayout(False)
        CType(Me.dgv_OrdemCompra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
