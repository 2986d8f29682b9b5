Partial Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Notas_Faturamento))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_ImprimirLancamentoAtual = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirEtiquetaNF = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirEtiquetaMateriais = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirEtiquetaNF_Volumes = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirFatura = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ImprimirLaudo = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Imprimir_Numeros_Serie = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Imprimir_Romaneio = New System.Windows.Forms.ToolStripMenuItem()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Detalhamento_Itens = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Servicos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Parcelas = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_DocumentosDeArrecadacaoReferenciados = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Complementares = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_InformacoesDeExportacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Integracao_Contabil = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_GerarGNRESubstituicaoTributaria = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Verificar_Estoque = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Reprocessar_Contas_AReceber = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Vincular_Contratos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Contratos_Vinculados = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_UF_Consumo_Produtos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Limpar_Zerar_Quantidade_Entrega = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Reprocessar_Faturamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Nota = New System.Windows.Forms.ToolStripButton()
        Me.btn_Visualiza = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_VisualizarNF = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_VisualizarDanfe = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_VisualizarDanfeSimplificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_CancelaNF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_NFE = New System.Windows.Forms.ToolStripButton()
        Me.btn_Nfe_Detalhes = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_ConsultaNFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Consulta_ReciboNFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Carta_Correcao_Eletronica = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_NFe_VisualizarXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_NFeConsultaDisponiblidadeDosServicosOnLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_NFeConsultaRelacaoDosWebServicesOnLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_DisponibilizarArquivoXMLNFeViaFTP = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_NFe_ReEnviar_XML_Cancelamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ConsultaSituacaoNFSe = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_ConsultaLoteNFSe = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Duplicata = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Refaz_Contabilizacao = New System.Windows.Forms.ToolStripButton()
        Me.btn_Boleto = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Receituario = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Importar_Doc = New System.Windows.Forms.ToolStripButton()
        Me.btn_Importar_Dados = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Custos = New System.Windows.Forms.ToolStripButton()
        Me.btn_Ajustar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Copiar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.btn_Mivorio = New System.Windows.Forms.ToolStripButton()
        Me.btn_Gerar_Financeiro = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.ed_Filial = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ed_Documento = New System.Windows.Forms.TextBox()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.lbl_FrPagto = New System.Windows.Forms.Label()
        Me.btn_FrPagto = New System.Windows.Forms.Button()
        Me.txt_FrPagto = New System.Windows.Forms.TextBox()
        Me.lbl_Transportador = New System.Windows.Forms.Label()
        Me.btn_Transportador = New System.Windows.Forms.Button()
        Me.txt_Transportador = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lab_VlTotal_Materiais_Contrato = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Materiais_Contrato = New System.Windows.Forms.TextBox()
        Me.lab_VlRetencoes_Produtos = New System.Windows.Forms.Label()
        Me.ed_VlRetencoes_Produtos = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.ed_VlAproxTributos = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ed_VlTotal_Descontos = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.ed_VlRetencoes = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ed_VlServicos = New System.Windows.Forms.TextBox()
        Me.ed_VlICMS = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ed_VlTotalNF = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ed_VlFunrural = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ed_VlIPI = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ed_VlICMS_Subst = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ed_VlBase_ICMS = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ed_VlBase_ICMS_Subst = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ed_VlProdutos = New System.Windows.Forms.TextBox()
        Me.ed_NrItens = New System.Windows.Forms.TextBox()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.txt_VlDesconto = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txt_VlOutras = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_VlFrete_NF = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_VlSeguro = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_Hora_Saida = New System.Windows.Forms.TextBox()
        Me.txt_Especie = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_Marca = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ed_Status = New System.Windows.Forms.TextBox()
        Me.txt_DtEmissao = New System.Windows.Forms.TextBox()
        Me.txt_DtSaida = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ed_NFE = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ed_Status_NFE = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.ed_NrProtocoloNFE = New System.Windows.Forms.TextBox()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.btn_Mensagem_ICMS_TRR = New System.Windows.Forms.Button()
        Me.btn_Regra_OBS = New System.Windows.Forms.Button()
        Me.pnl_TabelaContabil = New System.Windows.Forms.Panel()
        Me.txt_TabelaContabil = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_TabelaContabil = New System.Windows.Forms.Button()
        Me.lbl_TabelaContabil = New System.Windows.Forms.Label()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.txt_OBSSped = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btn_OBSSped = New System.Windows.Forms.Button()
        Me.lbl_OBSSped = New System.Windows.Forms.Label()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.txt_UF_Embarque = New System.Windows.Forms.TextBox()
        Me.lab_UF_Embarque = New System.Windows.Forms.Label()
        Me.lbl_UF_Embarque = New System.Windows.Forms.Label()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.txt_Local_Embarque = New System.Windows.Forms.TextBox()
        Me.lab_Local_Embarque = New System.Windows.Forms.Label()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.txt_Lacres = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.txt_PrDesconto_Financeiro = New System.Windows.Forms.TextBox()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.txt_VlCotacao = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.pnl_Desconto = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.txt_tomador_Frete = New System.Windows.Forms.TextBox()
        Me.lbl_tomador_Frete = New System.Windows.Forms.Label()
        Me.btn_tomador_Frete = New System.Windows.Forms.Button()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.txt_VlFrete_FOB = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.ed_NrPeso_Destino = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.txt_NrPeso_Bruto = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.txt_NrPeso_Liquido = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.txt_QtdeVolumes = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.txt_NrOrdemCarregamento = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.txt_NrVolumes = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.txt_NrOrdemCompra = New System.Windows.Forms.TextBox()
        Me.lab_NrOrdemCompra = New System.Windows.Forms.Label()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Pnl_Destino_Operacao = New System.Windows.Forms.Panel()
        Me.cmb_Nr_Destino_Operacao = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnl_Ind_Pres = New System.Windows.Forms.Panel()
        Me.cmb_Nr_Ind_Pres = New System.Windows.Forms.ComboBox()
        Me.Label300 = New System.Windows.Forms.Label()
        Me.pnl_Tabela_Preco = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_Tabela_Preco = New System.Windows.Forms.TextBox()
        Me.btn_Tabela_Preco = New System.Windows.Forms.Button()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_Vendedor_Indicador_Venda = New System.Windows.Forms.TextBox()
        Me.btn_Indicador_Venda = New System.Windows.Forms.Button()
        Me.lbl_Vendedor_Indicador_Venda = New System.Windows.Forms.Label()
        Me.Panel_Moeda = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txt_Moeda = New System.Windows.Forms.TextBox()
        Me.btn_Moeda = New System.Windows.Forms.Button()
        Me.lbl_Moeda = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.txt_Transportador_Redespacho = New System.Windows.Forms.TextBox()
        Me.lbl_Transportador_Redespacho = New System.Windows.Forms.Label()
        Me.btn_Transportador_Redespacho = New System.Windows.Forms.Button()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_Veiculo = New System.Windows.Forms.TextBox()
        Me.lbl_Veiculo = New System.Windows.Forms.Label()
        Me.btn_Veiculo = New System.Windows.Forms.Button()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.lbl_Convenio = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.lbl_Orcamento = New System.Windows.Forms.LinkLabel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lbl_RPS = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.txt_Tipo_NFe = New System.Windows.Forms.TextBox()
        Me.lbl_Tipo_NFe = New System.Windows.Forms.Label()
        Me.btn_Tipo_NFe = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lbl_Cod_Modelo = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txt_SerieNF = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lbl_SerieNF = New System.Windows.Forms.Label()
        Me.btn_SerieNF = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lab_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAutorizou_Credito = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.bar_Menu.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.pnl_TabelaContabil.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.Panel40.SuspendLayout()
        Me.Panel39.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.pnl_Desconto.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Pnl_Destino_Operacao.SuspendLayout()
        Me.pnl_Ind_Pres.SuspendLayout()
        Me.pnl_Tabela_Preco.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel_Moeda.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.lay_Produto.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Detalhamento, Me.ToolStripSeparator2, Me.btn_Nota, Me.btn_Visualiza, Me.ToolStripSeparator3, Me.btn_CancelaNF, Me.ToolStripSeparator5, Me.btn_NFE, Me.btn_Nfe_Detalhes, Me.ToolStripSeparator4, Me.btn_Duplicata, Me.ToolStripSeparator6, Me.btn_Refaz_Contabilizacao, Me.btn_Boleto, Me.ToolStripSeparator7, Me.btn_Receituario, Me.ToolStripSeparator9, Me.btn_Importar_Doc, Me.btn_Importar_Dados, Me.ToolStripSeparator10, Me.btn_Custos, Me.btn_Ajustar, Me.ToolStripSeparator11, Me.btn_Copiar, Me.ToolStripSeparator12, Me.btn_Historico_Alteracoes, Me.btn_Mivorio, Me.btn_Gerar_Financeiro})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1134, 25)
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
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ImprimirLancamentoAtual, Me.btn_ImprimirEtiquetaNF, Me.btn_ImprimirEtiquetaMateriais, Me.btn_ImprimirEtiquetaNF_Volumes, Me.btn_ImprimirFatura, Me.btn_ImprimirLaudo, Me.btn_Imprimir_Numeros_Serie, Me.ToolStripMenuItem9, Me.btn_Imprimir_Romaneio})
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(29, 22)
        '
        'btn_ImprimirLancamentoAtual
        '
        Me.btn_ImprimirLancamentoAtual.Name = "btn_ImprimirLancamentoAtual"
        Me.btn_ImprimirLancamentoAtual.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirLancamentoAtual.Text = "Imprimir Lançamento Atual"
        '
        'btn_ImprimirEtiquetaNF
        '
        Me.btn_ImprimirEtiquetaNF.Name = "btn_ImprimirEtiquetaNF"
        Me.btn_ImprimirEtiquetaNF.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirEtiquetaNF.Text = "Imprimir Etiqueta - NF"
        Me.btn_ImprimirEtiquetaNF.Visible = False
        '
        'btn_ImprimirEtiquetaMateriais
        '
        Me.btn_ImprimirEtiquetaMateriais.Name = "btn_ImprimirEtiquetaMateriais"
        Me.btn_ImprimirEtiquetaMateriais.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirEtiquetaMateriais.Text = "Imprimir Etiqueta - Materiais"
        Me.btn_ImprimirEtiquetaMateriais.Visible = False
        '
        'btn_ImprimirEtiquetaNF_Volumes
        '
        Me.btn_ImprimirEtiquetaNF_Volumes.Name = "btn_ImprimirEtiquetaNF_Volumes"
        Me.btn_ImprimirEtiquetaNF_Volumes.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirEtiquetaNF_Volumes.Text = "Imprimir Etiqueta - NF - Volumes"
        Me.btn_ImprimirEtiquetaNF_Volumes.Visible = False
        '
        'btn_ImprimirFatura
        '
        Me.btn_ImprimirFatura.Name = "btn_ImprimirFatura"
        Me.btn_ImprimirFatura.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirFatura.Text = "Imprimir Fatura"
        Me.btn_ImprimirFatura.Visible = False
        '
        'btn_ImprimirLaudo
        '
        Me.btn_ImprimirLaudo.Name = "btn_ImprimirLaudo"
        Me.btn_ImprimirLaudo.Size = New System.Drawing.Size(248, 22)
        Me.btn_ImprimirLaudo.Text = "Imprimir Laudo"
        Me.btn_ImprimirLaudo.Visible = False
        '
        'btn_Imprimir_Numeros_Serie
        '
        Me.btn_Imprimir_Numeros_Serie.Name = "btn_Imprimir_Numeros_Serie"
        Me.btn_Imprimir_Numeros_Serie.Size = New System.Drawing.Size(248, 22)
        Me.btn_Imprimir_Numeros_Serie.Text = "Imprimir Números de Série"
        Me.btn_Imprimir_Numeros_Serie.Visible = False
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(245, 6)
        Me.ToolStripMenuItem9.Visible = False
        '
        'btn_Imprimir_Romaneio
        '
        Me.btn_Imprimir_Romaneio.Name = "btn_Imprimir_Romaneio"
        Me.btn_Imprimir_Romaneio.Size = New System.Drawing.Size(248, 22)
        Me.btn_Imprimir_Romaneio.Text = "Imprimir Romaneio"
        Me.btn_Imprimir_Romaneio.Visible = False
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
        'btn_Detalhamento
        '
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Detalhamento_Itens, Me.btn_Detalhamento_Servicos, Me.btn_Detalhamento_Parcelas, Me.btn_DocumentosDeArrecadacaoReferenciados, Me.ToolStripMenuItem1, Me.btn_Complementares, Me.ToolStripMenuItem3, Me.btn_InformacoesDeExportacao, Me.btn_Integracao_Contabil, Me.ToolStripMenuItem8, Me.btn_GerarGNRESubstituicaoTributaria, Me.btn_Verificar_Estoque, Me.ToolStripMenuItem7, Me.btn_Reprocessar_Contas_AReceber, Me.ToolStripMenuItem11, Me.btn_Vincular_Contratos, Me.btn_Contratos_Vinculados, Me.btn_UF_Consumo_Produtos, Me.btn_Limpar_Zerar_Quantidade_Entrega, Me.btn_Reprocessar_Faturamento})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        '
        'btn_Detalhamento_Itens
        '
        Me.btn_Detalhamento_Itens.Name = "btn_Detalhamento_Itens"
        Me.btn_Detalhamento_Itens.Size = New System.Drawing.Size(389, 22)
        Me.btn_Detalhamento_Itens.Text = "Detalhamento de Itens"
        Me.btn_Detalhamento_Itens.ToolTipText = "Lançamento dos Produtos deste Lançamento"
        '
        'btn_Detalhamento_Servicos
        '
        Me.btn_Detalhamento_Servicos.Name = "btn_Detalhamento_Servicos"
        Me.btn_Detalhamento_Servicos.Size = New System.Drawing.Size(389, 22)
        Me.btn_Detalhamento_Servicos.Text = "Detalhamento de Serviços"
        Me.btn_Detalhamento_Servicos.ToolTipText = "Lançamento dos Serviços deste Lançamento"
        Me.btn_Detalhamento_Servicos.Visible = False
        '
        'btn_Detalhamento_Parcelas
        '
        Me.btn_Detalhamento_Parcelas.Name = "btn_Detalhamento_Parcelas"
        Me.btn_Detalhamento_Parcelas.Size = New System.Drawing.Size(389, 22)
        Me.btn_Detalhamento_Parcelas.Text = "Detalhamento de Parcelas"
        Me.btn_Detalhamento_Parcelas.ToolTipText = "Lançamento Financeiro deste Lançamento"
        '
        'btn_DocumentosDeArrecadacaoReferenciados
        '
        Me.btn_DocumentosDeArrecadacaoReferenciados.Name = "btn_DocumentosDeArrecadacaoReferenciados"
        Me.btn_DocumentosDeArrecadacaoReferenciados.Size = New System.Drawing.Size(389, 22)
        Me.btn_DocumentosDeArrecadacaoReferenciados.Text = "Documentos de Arrecadação Referenciados"
        Me.btn_DocumentosDeArrecadacaoReferenciados.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(386, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'btn_Complementares
        '
        Me.btn_Complementares.Name = "btn_Complementares"
        Me.btn_Complementares.Size = New System.Drawing.Size(389, 22)
        Me.btn_Complementares.Text = "Complementares"
        Me.btn_Complementares.Visible = False
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(386, 6)
        Me.ToolStripMenuItem3.Visible = False
        '
        'btn_InformacoesDeExportacao
        '
        Me.btn_InformacoesDeExportacao.Name = "btn_InformacoesDeExportacao"
        Me.btn_InformacoesDeExportacao.Size = New System.Drawing.Size(389, 22)
        Me.btn_InformacoesDeExportacao.Text = "Informações de Exportação"
        Me.btn_InformacoesDeExportacao.Visible = False
        '
        'btn_Integracao_Contabil
        '
        Me.btn_Integracao_Contabil.Name = "btn_Integracao_Contabil"
        Me.btn_Integracao_Contabil.Size = New System.Drawing.Size(389, 22)
        Me.btn_Integracao_Contabil.Text = "Integração Contábil"
        Me.btn_Integracao_Contabil.ToolTipText = "Geraçao da Integração deste Lançamento"
        Me.btn_Integracao_Contabil.Visible = False
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(386, 6)
        Me.ToolStripMenuItem8.Visible = False
        '
        'btn_GerarGNRESubstituicaoTributaria
        '
        Me.btn_GerarGNRESubstituicaoTributaria.Name = "btn_GerarGNRESubstituicaoTributaria"
        Me.btn_GerarGNRESubstituicaoTributaria.Size = New System.Drawing.Size(389, 22)
        Me.btn_GerarGNRESubstituicaoTributaria.Text = "Gerar GNRE Substituição Tributária"
        Me.btn_GerarGNRESubstituicaoTributaria.Visible = False
        '
        'btn_Verificar_Estoque
        '
        Me.btn_Verificar_Estoque.Name = "btn_Verificar_Estoque"
        Me.btn_Verificar_Estoque.Size = New System.Drawing.Size(389, 22)
        Me.btn_Verificar_Estoque.Text = "Verificar Estoque"
        Me.btn_Verificar_Estoque.Visible = False
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(386, 6)
        Me.ToolStripMenuItem7.Visible = False
        '
        'btn_Reprocessar_Contas_AReceber
        '
        Me.btn_Reprocessar_Contas_AReceber.Name = "btn_Reprocessar_Contas_AReceber"
        Me.btn_Reprocessar_Contas_AReceber.Size = New System.Drawing.Size(389, 22)
        Me.btn_Reprocessar_Contas_AReceber.Text = "Reprocessar Contas a Receber"
        Me.btn_Reprocessar_Contas_AReceber.Visible = False
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(386, 6)
        Me.ToolStripMenuItem11.Visible = False
        '
        'btn_Vincular_Contratos
        '
        Me.btn_Vincular_Contratos.Name = "btn_Vincular_Contratos"
        Me.btn_Vincular_Contratos.Size = New System.Drawing.Size(389, 22)
        Me.btn_Vincular_Contratos.Text = "Vincular Contratos"
        Me.btn_Vincular_Contratos.Visible = False
        '
        'btn_Contratos_Vinculados
        '
        Me.btn_Contratos_Vinculados.Name = "btn_Contratos_Vinculados"
        Me.btn_Contratos_Vinculados.Size = New System.Drawing.Size(389, 22)
        Me.btn_Contratos_Vinculados.Text = "Contratos Vinculados Gerados Automáticamente - Pesquisa"
        Me.btn_Contratos_Vinculados.Visible = False
        '
        'btn_UF_Consumo_Produtos
        '
        Me.btn_UF_Consumo_Produtos.Name = "btn_UF_Consumo_Produtos"
        Me.btn_UF_Consumo_Produtos.Size = New System.Drawing.Size(389, 22)
        Me.btn_UF_Consumo_Produtos.Text = "Informar UF/Estado de Consumo dos Produtos"
        Me.btn_UF_Consumo_Produtos.Visible = False
        '
        'btn_Limpar_Zerar_Quantidade_Entrega
        '
        Me.btn_Limpar_Zerar_Quantidade_Entrega.Name = "btn_Limpar_Zerar_Quantidade_Entrega"
        Me.btn_Limpar_Zerar_Quantidade_Entrega.Size = New System.Drawing.Size(389, 22)
        Me.btn_Limpar_Zerar_Quantidade_Entrega.Text = "Limpar/Zerar Quantidade de Entrega dos Produtos"
        Me.btn_Limpar_Zerar_Quantidade_Entrega.Visible = False
        '
        'btn_Reprocessar_Faturamento
        '
        Me.btn_Reprocessar_Faturamento.Enabled = False
        Me.btn_Reprocessar_Faturamento.Name = "btn_Reprocessar_Faturamento"
        Me.btn_Reprocessar_Faturamento.Size = New System.Drawing.Size(389, 22)
        Me.btn_Reprocessar_Faturamento.Text = "Reprocessar Lançamento (re-faturar)"
        Me.btn_Reprocessar_Faturamento.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Nota
        '
        Me.btn_Nota.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nota.Image = CType(resources.GetObject("btn_Nota.Image"), System.Drawing.Image)
        Me.btn_Nota.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nota.Name = "btn_Nota"
        Me.btn_Nota.Size = New System.Drawing.Size(23, 22)
        Me.btn_Nota.ToolTipText = "Gerar Nota Fiscal"
        '
        'btn_Visualiza
        '
        Me.btn_Visualiza.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Visualiza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_VisualizarNF, Me.btn_VisualizarDanfe, Me.btn_VisualizarDanfeSimplificado})
        Me.btn_Visualiza.Image = CType(resources.GetObject("btn_Visualiza.Image"), System.Drawing.Image)
        Me.btn_Visualiza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Visualiza.Name = "btn_Visualiza"
        Me.btn_Visualiza.Size = New System.Drawing.Size(29, 22)
        Me.btn_Visualiza.Text = "Pré Visualização de Documentos"
        '
        'btn_VisualizarNF
        '
        Me.btn_VisualizarNF.Name = "btn_VisualizarNF"
        Me.btn_VisualizarNF.Size = New System.Drawing.Size(248, 22)
        Me.btn_VisualizarNF.Text = "Pré-Visualizar NF"
        '
        'btn_VisualizarDanfe
        '
        Me.btn_VisualizarDanfe.Name = "btn_VisualizarDanfe"
        Me.btn_VisualizarDanfe.Size = New System.Drawing.Size(248, 22)
        Me.btn_VisualizarDanfe.Text = "Pré-Visualizar Danfe"
        '
        'btn_VisualizarDanfeSimplificado
        '
        Me.btn_VisualizarDanfeSimplificado.Name = "btn_VisualizarDanfeSimplificado"
        Me.btn_VisualizarDanfeSimplificado.Size = New System.Drawing.Size(248, 22)
        Me.btn_VisualizarDanfeSimplificado.Text = "Pré-Visualizar Danfe Simplificado"
        Me.btn_VisualizarDanfeSimplificado.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_CancelaNF
        '
        Me.btn_CancelaNF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_CancelaNF.Image = CType(resources.GetObject("btn_CancelaNF.Image"), System.Drawing.Image)
        Me.btn_CancelaNF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_CancelaNF.Name = "btn_CancelaNF"
        Me.btn_CancelaNF.Size = New System.Drawing.Size(23, 22)
        Me.btn_CancelaNF.ToolTipText = "Cancelar Nota Fiscal"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btn_NFE
        '
        Me.btn_NFE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_NFE.Image = CType(resources.GetObject("btn_NFE.Image"), System.Drawing.Image)
        Me.btn_NFE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_NFE.Name = "btn_NFE"
        Me.btn_NFE.Size = New System.Drawing.Size(23, 22)
        Me.btn_NFE.ToolTipText = "Transmitir Nota Fiscal Eletrônica NF-e"
        '
        'btn_Nfe_Detalhes
        '
        Me.btn_Nfe_Detalhes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Nfe_Detalhes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_ConsultaNFE, Me.btn_Consulta_ReciboNFE, Me.btn_Carta_Correcao_Eletronica, Me.btn_NFe_VisualizarXML, Me.ToolStripMenuItem6, Me.btn_NFeConsultaDisponiblidadeDosServicosOnLine, Me.btn_NFeConsultaRelacaoDosWebServicesOnLine, Me.ToolStripMenuItem2, Me.btn_DisponibilizarArquivoXMLNFeViaFTP, Me.btn_NFe_ReEnviar_XML_Cancelamento, Me.ToolStripMenuItem4, Me.btn_ConsultaSituacaoNFSe, Me.btn_ConsultaLoteNFSe, Me.ToolStripMenuItem5})
        Me.btn_Nfe_Detalhes.Image = CType(resources.GetObject("btn_Nfe_Detalhes.Image"), System.Drawing.Image)
        Me.btn_Nfe_Detalhes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Nfe_Detalhes.Name = "btn_Nfe_Detalhes"
        Me.btn_Nfe_Detalhes.Size = New System.Drawing.Size(29, 22)
        Me.btn_Nfe_Detalhes.ToolTipText = "Detalhamento"
        '
        'btn_ConsultaNFE
        '
        Me.btn_ConsultaNFE.Name = "btn_ConsultaNFE"
        Me.btn_ConsultaNFE.Size = New System.Drawing.Size(344, 22)
        Me.btn_ConsultaNFE.Text = "NF-e Consulta OnLine"
        '
        'btn_Consulta_ReciboNFE
        '
        Me.btn_Consulta_ReciboNFE.Name = "btn_Consulta_ReciboNFE"
        Me.btn_Consulta_ReciboNFE.Size = New System.Drawing.Size(344, 22)
        Me.btn_Consulta_ReciboNFE.Text = "NF-e Consulta Status"
        '
        'btn_Carta_Correcao_Eletronica
        '
        Me.btn_Carta_Correcao_Eletronica.Name = "btn_Carta_Correcao_Eletronica"
        Me.btn_Carta_Correcao_Eletronica.Size = New System.Drawing.Size(344, 22)
        Me.btn_Carta_Correcao_Eletronica.Text = "Carta de Correção Eletrônica CC-e"
        '
        'btn_NFe_VisualizarXML
        '
        Me.btn_NFe_VisualizarXML.Name = "btn_NFe_VisualizarXML"
        Me.btn_NFe_VisualizarXML.Size = New System.Drawing.Size(344, 22)
        Me.btn_NFe_VisualizarXML.Text = "NF-e Visualizar XML"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(341, 6)
        '
        'btn_NFeConsultaDisponiblidadeDosServicosOnLine
        '
        Me.btn_NFeConsultaDisponiblidadeDosServicosOnLine.Name = "btn_NFeConsultaDisponiblidadeDosServicosOnLine"
        Me.btn_NFeConsultaDisponiblidadeDosServicosOnLine.Size = New System.Drawing.Size(344, 22)
        Me.btn_NFeConsultaDisponiblidadeDosServicosOnLine.Text = "NF-e Consulta Disponibilidade dos Serviços OnLine"
        '
        'btn_NFeConsultaRelacaoDosWebServicesOnLine
        '
        Me.btn_NFeConsultaRelacaoDosWebServicesOnLine.Name = "btn_NFeConsultaRelacaoDosWebServicesOnLine"
        Me.btn_NFeConsultaRelacaoDosWebServicesOnLine.Size = New System.Drawing.Size(344, 22)
        Me.btn_NFeConsultaRelacaoDosWebServicesOnLine.Text = "NF-e Consulta Relação dos WebServices OnLine"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(341, 6)
        '
        'btn_DisponibilizarArquivoXMLNFeViaFTP
        '
        Me.btn_DisponibilizarArquivoXMLNFeViaFTP.Name = "btn_DisponibilizarArquivoXMLNFeViaFTP"
        Me.btn_DisponibilizarArquivoXMLNFeViaFTP.Size = New System.Drawing.Size(344, 22)
        Me.btn_DisponibilizarArquivoXMLNFeViaFTP.Text = "NF-e Disponibilizar Arquivo XML Via FTP"
        '
        'btn_NFe_ReEnviar_XML_Cancelamento
        '
        Me.btn_NFe_ReEnviar_XML_Cancelamento.Name = "btn_NFe_ReEnviar_XML_Cancelamento"
        Me.btn_NFe_ReEnviar_XML_Cancelamento.Size = New System.Drawing.Size(344, 22)
        Me.btn_NFe_ReEnviar_XML_Cancelamento.Text = "NF-e Re-Enviar XML Cancelamento"
        Me.btn_NFe_ReEnviar_XML_Cancelamento.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(341, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'btn_ConsultaSituacaoNFSe
        '
        Me.btn_ConsultaSituacaoNFSe.Name = "btn_ConsultaSituacaoNFSe"
        Me.btn_ConsultaSituacaoNFSe.Size = New System.Drawing.Size(344, 22)
        Me.btn_ConsultaSituacaoNFSe.Text = "NFS-e Consulta Situação"
        Me.btn_ConsultaSituacaoNFSe.Visible = False
        '
        'btn_ConsultaLoteNFSe
        '
        Me.btn_ConsultaLoteNFSe.Name = "btn_ConsultaLoteNFSe"
        Me.btn_ConsultaLoteNFSe.Size = New System.Drawing.Size(344, 22)
        Me.btn_ConsultaLoteNFSe.Text = "NFS-e Consulta Lote"
        Me.btn_ConsultaLoteNFSe.Visible = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(341, 6)
        Me.ToolStripMenuItem5.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator4.Visible = False
        '
        'btn_Duplicata
        '
        Me.btn_Duplicata.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Duplicata.Image = CType(resources.GetObject("btn_Duplicata.Image"), System.Drawing.Image)
        Me.btn_Duplicata.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Duplicata.Name = "btn_Duplicata"
        Me.btn_Duplicata.Size = New System.Drawing.Size(23, 22)
        Me.btn_Duplicata.Text = "Impressão de Duplicata"
        Me.btn_Duplicata.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator6.Visible = False
        '
        'btn_Refaz_Contabilizacao
        '
        Me.btn_Refaz_Contabilizacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Refaz_Contabilizacao.Image = CType(resources.GetObject("btn_Refaz_Contabilizacao.Image"), System.Drawing.Image)
        Me.btn_Refaz_Contabilizacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Refaz_Contabilizacao.Name = "btn_Refaz_Contabilizacao"
        Me.btn_Refaz_Contabilizacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Refaz_Contabilizacao.Text = "Refazer Contabilização do Lançamento Atual"
        Me.btn_Refaz_Contabilizacao.Visible = False
        '
        'btn_Boleto
        '
        Me.btn_Boleto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Boleto.Image = CType(resources.GetObject("btn_Boleto.Image"), System.Drawing.Image)
        Me.btn_Boleto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Boleto.Name = "btn_Boleto"
        Me.btn_Boleto.Size = New System.Drawing.Size(23, 22)
        Me.btn_Boleto.ToolTipText = "Imprimir Boletos"
        Me.btn_Boleto.Visible = False
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator7.Visible = False
        '
        'btn_Receituario
        '
        Me.btn_Receituario.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Receituario.Image = CType(resources.GetObject("btn_Receituario.Image"), System.Drawing.Image)
        Me.btn_Receituario.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Receituario.Name = "btn_Receituario"
        Me.btn_Receituario.Size = New System.Drawing.Size(23, 22)
        Me.btn_Receituario.ToolTipText = "Gerar Receituário Agronômico"
        Me.btn_Receituario.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator9.Visible = False
        '
        'btn_Importar_Doc
        '
        Me.btn_Importar_Doc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Doc.Image = CType(resources.GetObject("btn_Importar_Doc.Image"), System.Drawing.Image)
        Me.btn_Importar_Doc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Doc.Name = "btn_Importar_Doc"
        Me.btn_Importar_Doc.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Doc.ToolTipText = "Importar / Scanear Documentos"
        Me.btn_Importar_Doc.Visible = False
        '
        'btn_Importar_Dados
        '
        Me.btn_Importar_Dados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Dados.Image = CType(resources.GetObject("btn_Importar_Dados.Image"), System.Drawing.Image)
        Me.btn_Importar_Dados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Dados.Name = "btn_Importar_Dados"
        Me.btn_Importar_Dados.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Dados.ToolTipText = "Importar Dados"
        Me.btn_Importar_Dados.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator10.Visible = False
        '
        'btn_Custos
        '
        Me.btn_Custos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Custos.Image = CType(resources.GetObject("btn_Custos.Image"), System.Drawing.Image)
        Me.btn_Custos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Custos.Name = "btn_Custos"
        Me.btn_Custos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Custos.Text = "Desdobramento de Custos"
        Me.btn_Custos.Visible = False
        '
        'btn_Ajustar
        '
        Me.btn_Ajustar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajustar.Image = CType(resources.GetObject("btn_Ajustar.Image"), System.Drawing.Image)
        Me.btn_Ajustar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajustar.Name = "btn_Ajustar"
        Me.btn_Ajustar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajustar.ToolTipText = "Ajuste de Base de Impostos"
        Me.btn_Ajustar.Visible = False
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Copiar
        '
        Me.btn_Copiar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Copiar.Image = CType(resources.GetObject("btn_Copiar.Image"), System.Drawing.Image)
        Me.btn_Copiar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Copiar.Name = "btn_Copiar"
        Me.btn_Copiar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Copiar.ToolTipText = "Copiar Registro Atual"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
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
        'btn_Mivorio
        '
        Me.btn_Mivorio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Mivorio.Image = CType(resources.GetObject("btn_Mivorio.Image"), System.Drawing.Image)
        Me.btn_Mivorio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Mivorio.Name = "btn_Mivorio"
        Me.btn_Mivorio.Size = New System.Drawing.Size(23, 22)
        Me.btn_Mivorio.ToolTipText = "Integração Mivorio Tributário Fiscal"
        Me.btn_Mivorio.Visible = False
        '
        'btn_Gerar_Financeiro
        '
        Me.btn_Gerar_Financeiro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Financeiro.Image = CType(resources.GetObject("btn_Gerar_Financeiro.Image"), System.Drawing.Image)
        Me.btn_Gerar_Financeiro.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Financeiro.Name = "btn_Gerar_Financeiro"
        Me.btn_Gerar_Financeiro.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Financeiro.ToolTipText = "Gerar Financeiro Títulos a Receber"
        Me.btn_Gerar_Financeiro.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(70, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Lançamento"
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Cliente.TabIndex = 5
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cliente.Location = New System.Drawing.Point(227, 2)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cliente.TabIndex = 4
        Me.btn_Cliente.TabStop = False
        Me.btn_Cliente.Text = "..."
        Me.btn_Cliente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cliente.UseVisualStyleBackColor = True
        '
        'txt_Cliente
        '
        Me.txt_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.Location = New System.Drawing.Point(167, 3)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cliente.TabIndex = 3
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 8
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(227, 2)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 7
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'ed_Filial
        '
        Me.ed_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Filial.Location = New System.Drawing.Point(167, 3)
        Me.ed_Filial.Name = "ed_Filial"
        Me.ed_Filial.Size = New System.Drawing.Size(60, 21)
        Me.ed_Filial.TabIndex = 6
        Me.ed_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(41, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Documento Fiscal"
        '
        'ed_Documento
        '
        Me.ed_Documento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Documento.Location = New System.Drawing.Point(167, 3)
        Me.ed_Documento.Name = "ed_Documento"
        Me.ed_Documento.Size = New System.Drawing.Size(60, 21)
        Me.ed_Documento.TabIndex = 13
        Me.ed_Documento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 25
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(227, 2)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 22
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(167, 3)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 21
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_FrPagto
        '
        Me.lbl_FrPagto.AutoSize = True
        Me.lbl_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FrPagto.Location = New System.Drawing.Point(255, 7)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Size = New System.Drawing.Size(136, 13)
        Me.lbl_FrPagto.TabIndex = 28
        Me.lbl_FrPagto.Text = "FORMA DE PAGAMENTO"
        '
        'btn_FrPagto
        '
        Me.btn_FrPagto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FrPagto.Location = New System.Drawing.Point(227, 2)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Size = New System.Drawing.Size(25, 23)
        Me.btn_FrPagto.TabIndex = 24
        Me.btn_FrPagto.TabStop = False
        Me.btn_FrPagto.Text = "..."
        Me.btn_FrPagto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FrPagto.UseVisualStyleBackColor = True
        '
        'txt_FrPagto
        '
        Me.txt_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FrPagto.Location = New System.Drawing.Point(167, 3)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Size = New System.Drawing.Size(60, 21)
        Me.txt_FrPagto.TabIndex = 23
        Me.txt_FrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Transportador
        '
        Me.lbl_Transportador.AutoSize = True
        Me.lbl_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Transportador.Location = New System.Drawing.Point(255, 6)
        Me.lbl_Transportador.Name = "lbl_Transportador"
        Me.lbl_Transportador.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Transportador.TabIndex = 62
        Me.lbl_Transportador.Text = "TRANSPORTADOR"
        '
        'btn_Transportador
        '
        Me.btn_Transportador.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transportador.Location = New System.Drawing.Point(227, 2)
        Me.btn_Transportador.Name = "btn_Transportador"
        Me.btn_Transportador.Size = New System.Drawing.Size(25, 23)
        Me.btn_Transportador.TabIndex = 31
        Me.btn_Transportador.TabStop = False
        Me.btn_Transportador.Tag = "tag_transportador"
        Me.btn_Transportador.Text = "..."
        Me.btn_Transportador.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transportador.UseVisualStyleBackColor = True
        '
        'txt_Transportador
        '
        Me.txt_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transportador.Location = New System.Drawing.Point(167, 3)
        Me.txt_Transportador.Name = "txt_Transportador"
        Me.txt_Transportador.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transportador.TabIndex = 30
        Me.txt_Transportador.Tag = "tag_transportador"
        Me.txt_Transportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(75, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Tag = "tag_obs"
        Me.Label2.Text = "Complemento"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox1.Controls.Add(Me.Label56)
        Me.GroupBox1.Controls.Add(Me.lab_VlTotal_Materiais_Contrato)
        Me.GroupBox1.Controls.Add(Me.ed_VlTotal_Materiais_Contrato)
        Me.GroupBox1.Controls.Add(Me.lab_VlRetencoes_Produtos)
        Me.GroupBox1.Controls.Add(Me.ed_VlRetencoes_Produtos)
        Me.GroupBox1.Controls.Add(Me.Label51)
        Me.GroupBox1.Controls.Add(Me.ed_VlAproxTributos)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.ed_VlTotal_Descontos)
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.ed_VlRetencoes)
        Me.GroupBox1.Controls.Add(Me.Label37)
        Me.GroupBox1.Controls.Add(Me.ed_VlServicos)
        Me.GroupBox1.Controls.Add(Me.ed_VlICMS)
        Me.GroupBox1.Controls.Add(Me.Label29)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.ed_VlTotalNF)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.ed_VlFunrural)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.ed_VlIPI)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.ed_VlICMS_Subst)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.ed_VlBase_ICMS)
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Controls.Add(Me.ed_VlBase_ICMS_Subst)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.ed_VlProdutos)
        Me.GroupBox1.Controls.Add(Me.ed_NrItens)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 676)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1134, 108)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Valores Totais do Lançamento"
        '
        'lab_VlTotal_Materiais_Contrato
        '
        Me.lab_VlTotal_Materiais_Contrato.AutoSize = True
        Me.lab_VlTotal_Materiais_Contrato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlTotal_Materiais_Contrato.Location = New System.Drawing.Point(867, 59)
        Me.lab_VlTotal_Materiais_Contrato.Name = "lab_VlTotal_Materiais_Contrato"
        Me.lab_VlTotal_Materiais_Contrato.Size = New System.Drawing.Size(77, 13)
        Me.lab_VlTotal_Materiais_Contrato.TabIndex = 112
        Me.lab_VlTotal_Materiais_Contrato.Text = "VL. Mat. Cont."
        Me.lab_VlTotal_Materiais_Contrato.Visible = False
        '
        'ed_VlTotal_Materiais_Contrato
        '
        Me.ed_VlTotal_Materiais_Contrato.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Materiais_Contrato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Materiais_Contrato.Location = New System.Drawing.Point(834, 75)
        Me.ed_VlTotal_Materiais_Contrato.Name = "ed_VlTotal_Materiais_Contrato"
        Me.ed_VlTotal_Materiais_Contrato.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotal_Materiais_Contrato.TabIndex = 111
        Me.ed_VlTotal_Materiais_Contrato.Text = "0,00"
        Me.ed_VlTotal_Materiais_Contrato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ed_VlTotal_Materiais_Contrato.Visible = False
        '
        'lab_VlRetencoes_Produtos
        '
        Me.lab_VlRetencoes_Produtos.AutoSize = True
        Me.lab_VlRetencoes_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlRetencoes_Produtos.Location = New System.Drawing.Point(752, 59)
        Me.lab_VlRetencoes_Produtos.Name = "lab_VlRetencoes_Produtos"
        Me.lab_VlRetencoes_Produtos.Size = New System.Drawing.Size(75, 13)
        Me.lab_VlRetencoes_Produtos.TabIndex = 110
        Me.lab_VlRetencoes_Produtos.Text = "VL. Ret. Prod."
        Me.lab_VlRetencoes_Produtos.Visible = False
        '
        'ed_VlRetencoes_Produtos
        '
        Me.ed_VlRetencoes_Produtos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlRetencoes_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlRetencoes_Produtos.Location = New System.Drawing.Point(718, 75)
        Me.ed_VlRetencoes_Produtos.Name = "ed_VlRetencoes_Produtos"
        Me.ed_VlRetencoes_Produtos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlRetencoes_Produtos.TabIndex = 109
        Me.ed_VlRetencoes_Produtos.Text = "0,00"
        Me.ed_VlRetencoes_Produtos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ed_VlRetencoes_Produtos.Visible = False
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(629, 17)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(83, 13)
        Me.Label51.TabIndex = 108
        Me.Label51.Text = "VL. Aprox. Trib."
        '
        'ed_VlAproxTributos
        '
        Me.ed_VlAproxTributos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlAproxTributos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlAproxTributos.Location = New System.Drawing.Point(602, 33)
        Me.ed_VlAproxTributos.Name = "ed_VlAproxTributos"
        Me.ed_VlAproxTributos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlAproxTributos.TabIndex = 107
        Me.ed_VlAproxTributos.Text = "0,00"
        Me.ed_VlAproxTributos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(53, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = "Vl. Desconto Total"
        '
        'ed_VlTotal_Descontos
        '
        Me.ed_VlTotal_Descontos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Descontos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Descontos.Location = New System.Drawing.Point(37, 74)
        Me.ed_VlTotal_Descontos.Name = "ed_VlTotal_Descontos"
        Me.ed_VlTotal_Descontos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotal_Descontos.TabIndex = 105
        Me.ed_VlTotal_Descontos.Text = "0,00"
        Me.ed_VlTotal_Descontos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(184, 58)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(76, 13)
        Me.Label44.TabIndex = 104
        Me.Label44.Text = "VL. Retenções"
        '
        'ed_VlRetencoes
        '
        Me.ed_VlRetencoes.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlRetencoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlRetencoes.Location = New System.Drawing.Point(150, 74)
        Me.ed_VlRetencoes.Name = "ed_VlRetencoes"
        Me.ed_VlRetencoes.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlRetencoes.TabIndex = 103
        Me.ed_VlRetencoes.Text = "0,00"
        Me.ed_VlRetencoes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(537, 59)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(62, 13)
        Me.Label37.TabIndex = 102
        Me.Label37.Text = "Vl. Serviços"
        '
        'ed_VlServicos
        '
        Me.ed_VlServicos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlServicos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlServicos.Location = New System.Drawing.Point(489, 75)
        Me.ed_VlServicos.Name = "ed_VlServicos"
        Me.ed_VlServicos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlServicos.TabIndex = 101
        Me.ed_VlServicos.Text = "0,00"
        Me.ed_VlServicos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_VlICMS
        '
        Me.ed_VlICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlICMS.Location = New System.Drawing.Point(150, 33)
        Me.ed_VlICMS.Name = "ed_VlICMS"
        Me.ed_VlICMS.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlICMS.TabIndex = 100
        Me.ed_VlICMS.Text = "0,00"
        Me.ed_VlICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(71, 17)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(76, 13)
        Me.Label29.TabIndex = 99
        Me.Label29.Text = "VL. Base ICMS"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(650, 59)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(62, 13)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "Vl. Total NF"
        '
        'ed_VlTotalNF
        '
        Me.ed_VlTotalNF.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotalNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotalNF.Location = New System.Drawing.Point(602, 75)
        Me.ed_VlTotalNF.Name = "ed_VlTotalNF"
        Me.ed_VlTotalNF.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotalNF.TabIndex = 97
        Me.ed_VlTotalNF.Text = "0,00"
        Me.ed_VlTotalNF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(308, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 13)
        Me.Label16.TabIndex = 96
        Me.Label16.Text = "VL. Funrural"
        '
        'ed_VlFunrural
        '
        Me.ed_VlFunrural.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlFunrural.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlFunrural.Location = New System.Drawing.Point(263, 75)
        Me.ed_VlFunrural.Name = "ed_VlFunrural"
        Me.ed_VlFunrural.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlFunrural.TabIndex = 95
        Me.ed_VlFunrural.Text = "0,00"
        Me.ed_VlFunrural.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(560, 17)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(39, 13)
        Me.Label18.TabIndex = 94
        Me.Label18.Text = "VL. IPI"
        '
        'ed_VlIPI
        '
        Me.ed_VlIPI.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlIPI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlIPI.Location = New System.Drawing.Point(489, 33)
        Me.ed_VlIPI.Name = "ed_VlIPI"
        Me.ed_VlIPI.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlIPI.TabIndex = 93
        Me.ed_VlIPI.Text = "0,00"
        Me.ed_VlIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(410, 17)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(76, 13)
        Me.Label20.TabIndex = 92
        Me.Label20.Text = "VL. ICMS Subs"
        '
        'ed_VlICMS_Subst
        '
        Me.ed_VlICMS_Subst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlICMS_Subst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlICMS_Subst.Location = New System.Drawing.Point(376, 33)
        Me.ed_VlICMS_Subst.Name = "ed_VlICMS_Subst"
        Me.ed_VlICMS_Subst.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlICMS_Subst.TabIndex = 91
        Me.ed_VlICMS_Subst.Text = "0,00"
        Me.ed_VlICMS_Subst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(210, 17)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(50, 13)
        Me.Label22.TabIndex = 90
        Me.Label22.Text = "VL. ICMS"
        '
        'ed_VlBase_ICMS
        '
        Me.ed_VlBase_ICMS.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlBase_ICMS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlBase_ICMS.Location = New System.Drawing.Point(37, 33)
        Me.ed_VlBase_ICMS.Name = "ed_VlBase_ICMS"
        Me.ed_VlBase_ICMS.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlBase_ICMS.TabIndex = 89
        Me.ed_VlBase_ICMS.Text = "0,00"
        Me.ed_VlBase_ICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(289, 17)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(84, 13)
        Me.Label26.TabIndex = 88
        Me.Label26.Text = "VL. B. ICMS Sub"
        '
        'ed_VlBase_ICMS_Subst
        '
        Me.ed_VlBase_ICMS_Subst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlBase_ICMS_Subst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlBase_ICMS_Subst.Location = New System.Drawing.Point(263, 33)
        Me.ed_VlBase_ICMS_Subst.Name = "ed_VlBase_ICMS_Subst"
        Me.ed_VlBase_ICMS_Subst.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlBase_ICMS_Subst.TabIndex = 87
        Me.ed_VlBase_ICMS_Subst.Text = "0,00"
        Me.ed_VlBase_ICMS_Subst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(16, 17)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(17, 13)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "IT"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(421, 59)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(65, 13)
        Me.Label28.TabIndex = 85
        Me.Label28.Text = "Vl. Produtos"
        '
        'ed_VlProdutos
        '
        Me.ed_VlProdutos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlProdutos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlProdutos.Location = New System.Drawing.Point(376, 75)
        Me.ed_VlProdutos.Name = "ed_VlProdutos"
        Me.ed_VlProdutos.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlProdutos.TabIndex = 84
        Me.ed_VlProdutos.Text = "0,00"
        Me.ed_VlProdutos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_NrItens
        '
        Me.ed_NrItens.BackColor = System.Drawing.SystemColors.Window
        Me.ed_NrItens.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrItens.Location = New System.Drawing.Point(4, 33)
        Me.ed_NrItens.Name = "ed_NrItens"
        Me.ed_NrItens.Size = New System.Drawing.Size(29, 21)
        Me.ed_NrItens.TabIndex = 83
        Me.ed_NrItens.Text = "0"
        Me.ed_NrItens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(167, 3)
        Me.txt_OBS.MaxLength = 1500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS.Size = New System.Drawing.Size(700, 75)
        Me.txt_OBS.TabIndex = 65
        Me.txt_OBS.Tag = "tag_obs"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlDesconto.TabIndex = 53
        Me.txt_VlDesconto.Tag = "tag_vldesconto"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(79, 7)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(68, 13)
        Me.Label33.TabIndex = 76
        Me.Label33.Tag = "tag_vlseguro"
        Me.Label33.Text = "Valor Seguro"
        '
        'txt_VlOutras
        '
        Me.txt_VlOutras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlOutras.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlOutras.Name = "txt_VlOutras"
        Me.txt_VlOutras.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlOutras.TabIndex = 54
        Me.txt_VlOutras.Tag = "tag_vloutras"
        Me.txt_VlOutras.Text = "0,00"
        Me.txt_VlOutras.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(69, 7)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(78, 13)
        Me.Label34.TabIndex = 74
        Me.Label34.Tag = "tag_vloutras"
        Me.Label34.Text = "Outros Valores"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(87, 7)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(60, 13)
        Me.Label35.TabIndex = 73
        Me.Label35.Tag = "tag_vlfrete_nf"
        Me.Label35.Text = "Valor Frete"
        '
        'txt_VlFrete_NF
        '
        Me.txt_VlFrete_NF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFrete_NF.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlFrete_NF.Name = "txt_VlFrete_NF"
        Me.txt_VlFrete_NF.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlFrete_NF.TabIndex = 49
        Me.txt_VlFrete_NF.Tag = "tag_vlfrete_nf"
        Me.txt_VlFrete_NF.Text = "0,00"
        Me.txt_VlFrete_NF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(68, 7)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(79, 13)
        Me.Label30.TabIndex = 79
        Me.Label30.Tag = "tag_vldesconto"
        Me.Label30.Text = "Valor Desconto"
        '
        'txt_VlSeguro
        '
        Me.txt_VlSeguro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlSeguro.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlSeguro.Name = "txt_VlSeguro"
        Me.txt_VlSeguro.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlSeguro.TabIndex = 55
        Me.txt_VlSeguro.Tag = "tag_vlseguro"
        Me.txt_VlSeguro.Text = "0,00"
        Me.txt_VlSeguro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(88, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 13)
        Me.Label11.TabIndex = 81
        Me.Label11.Tag = "tag_dtsaida"
        Me.Label11.Text = "Data Saída"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(64, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 80
        Me.Label12.Text = "Data Emissão"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(88, 7)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 13)
        Me.Label13.TabIndex = 82
        Me.Label13.Tag = "tag_hora_saida"
        Me.Label13.Text = "Hora Saída"
        '
        'txt_Hora_Saida
        '
        Me.txt_Hora_Saida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Hora_Saida.Location = New System.Drawing.Point(167, 3)
        Me.txt_Hora_Saida.Name = "txt_Hora_Saida"
        Me.txt_Hora_Saida.Size = New System.Drawing.Size(60, 21)
        Me.txt_Hora_Saida.TabIndex = 27
        Me.txt_Hora_Saida.Tag = "tag_hora_saida"
        Me.txt_Hora_Saida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Especie
        '
        Me.txt_Especie.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Especie.Location = New System.Drawing.Point(167, 3)
        Me.txt_Especie.MaxLength = 20
        Me.txt_Especie.Name = "txt_Especie"
        Me.txt_Especie.Size = New System.Drawing.Size(132, 21)
        Me.txt_Especie.TabIndex = 40
        Me.txt_Especie.Tag = "tag_especie"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(104, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(43, 13)
        Me.Label14.TabIndex = 86
        Me.Label14.Tag = "tag_especie"
        Me.Label14.Text = "Espécie"
        '
        'txt_Marca
        '
        Me.txt_Marca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Marca.Location = New System.Drawing.Point(167, 3)
        Me.txt_Marca.MaxLength = 20
        Me.txt_Marca.Name = "txt_Marca"
        Me.txt_Marca.Size = New System.Drawing.Size(132, 21)
        Me.txt_Marca.TabIndex = 41
        Me.txt_Marca.Tag = "tag_marca"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(111, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 13)
        Me.Label15.TabIndex = 88
        Me.Label15.Tag = "tag_marca"
        Me.Label15.Text = "Marca"
        '
        'lbl_Status
        '
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status.Location = New System.Drawing.Point(227, 7)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(51, 13)
        Me.lbl_Status.TabIndex = 10
        Me.lbl_Status.Text = "STATUS"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(103, 7)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(44, 13)
        Me.Label24.TabIndex = 93
        Me.Label24.Text = "Status"
        '
        'ed_Status
        '
        Me.ed_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Status.Location = New System.Drawing.Point(167, 3)
        Me.ed_Status.Name = "ed_Status"
        Me.ed_Status.Size = New System.Drawing.Size(60, 21)
        Me.ed_Status.TabIndex = 9
        Me.ed_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtEmissao
        '
        Me.txt_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao.Location = New System.Drawing.Point(167, 3)
        Me.txt_DtEmissao.Name = "txt_DtEmissao"
        Me.txt_DtEmissao.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtEmissao.TabIndex = 25
        Me.txt_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtSaida
        '
        Me.txt_DtSaida.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtSaida.Location = New System.Drawing.Point(167, 3)
        Me.txt_DtSaida.Name = "txt_DtSaida"
        Me.txt_DtSaida.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtSaida.TabIndex = 26
        Me.txt_DtSaida.Tag = "tag_dtsaida"
        Me.txt_DtSaida.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(87, 7)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(60, 13)
        Me.Label31.TabIndex = 96
        Me.Label31.Text = "Chave NFE"
        '
        'ed_NFE
        '
        Me.ed_NFE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NFE.Location = New System.Drawing.Point(167, 3)
        Me.ed_NFE.Name = "ed_NFE"
        Me.ed_NFE.Size = New System.Drawing.Size(520, 21)
        Me.ed_NFE.TabIndex = 17
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(87, 7)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(60, 13)
        Me.Label32.TabIndex = 98
        Me.Label32.Text = "Status NFE"
        '
        'ed_Status_NFE
        '
        Me.ed_Status_NFE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Status_NFE.Location = New System.Drawing.Point(167, 3)
        Me.ed_Status_NFE.Name = "ed_Status_NFE"
        Me.ed_Status_NFE.Size = New System.Drawing.Size(520, 21)
        Me.ed_Status_NFE.TabIndex = 18
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(95, 7)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(52, 13)
        Me.Label36.TabIndex = 101
        Me.Label36.Text = "Protocolo"
        '
        'ed_NrProtocoloNFE
        '
        Me.ed_NrProtocoloNFE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrProtocoloNFE.Location = New System.Drawing.Point(167, 3)
        Me.ed_NrProtocoloNFE.Name = "ed_NrProtocoloNFE"
        Me.ed_NrProtocoloNFE.Size = New System.Drawing.Size(162, 21)
        Me.ed_NrProtocoloNFE.TabIndex = 19
        '
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 15)
        Me.pnl_Principal.Controls.Add(Me.Panel42)
        Me.pnl_Principal.Controls.Add(Me.pnl_TabelaContabil)
        Me.pnl_Principal.Controls.Add(Me.Panel41)
        Me.pnl_Principal.Controls.Add(Me.Panel40)
        Me.pnl_Principal.Controls.Add(Me.Panel39)
        Me.pnl_Principal.Controls.Add(Me.Panel38)
        Me.pnl_Principal.Controls.Add(Me.Panel37)
        Me.pnl_Principal.Controls.Add(Me.Panel36)
        Me.pnl_Principal.Controls.Add(Me.Panel35)
        Me.pnl_Principal.Controls.Add(Me.Panel34)
        Me.pnl_Principal.Controls.Add(Me.pnl_Desconto)
        Me.pnl_Principal.Controls.Add(Me.Panel32)
        Me.pnl_Principal.Controls.Add(Me.Panel31)
        Me.pnl_Principal.Controls.Add(Me.Panel30)
        Me.pnl_Principal.Controls.Add(Me.Panel29)
        Me.pnl_Principal.Controls.Add(Me.Panel28)
        Me.pnl_Principal.Controls.Add(Me.Panel27)
        Me.pnl_Principal.Controls.Add(Me.Panel26)
        Me.pnl_Principal.Controls.Add(Me.Panel25)
        Me.pnl_Principal.Controls.Add(Me.Panel24)
        Me.pnl_Principal.Controls.Add(Me.Panel23)
        Me.pnl_Principal.Controls.Add(Me.Panel22)
        Me.pnl_Principal.Controls.Add(Me.Panel21)
        Me.pnl_Principal.Controls.Add(Me.Pnl_Destino_Operacao)
        Me.pnl_Principal.Controls.Add(Me.pnl_Ind_Pres)
        Me.pnl_Principal.Controls.Add(Me.pnl_Tabela_Preco)
        Me.pnl_Principal.Controls.Add(Me.Panel20)
        Me.pnl_Principal.Controls.Add(Me.Panel_Moeda)
        Me.pnl_Principal.Controls.Add(Me.Panel18)
        Me.pnl_Principal.Controls.Add(Me.Panel17)
        Me.pnl_Principal.Controls.Add(Me.Panel16)
        Me.pnl_Principal.Controls.Add(Me.Panel15)
        Me.pnl_Principal.Controls.Add(Me.Panel14)
        Me.pnl_Principal.Controls.Add(Me.Panel13)
        Me.pnl_Principal.Controls.Add(Me.Panel12)
        Me.pnl_Principal.Controls.Add(Me.Panel11)
        Me.pnl_Principal.Controls.Add(Me.Panel10)
        Me.pnl_Principal.Controls.Add(Me.Panel9)
        Me.pnl_Principal.Controls.Add(Me.Panel8)
        Me.pnl_Principal.Controls.Add(Me.Panel7)
        Me.pnl_Principal.Controls.Add(Me.Panel6)
        Me.pnl_Principal.Controls.Add(Me.Panel5)
        Me.pnl_Principal.Controls.Add(Me.Panel4)
        Me.pnl_Principal.Controls.Add(Me.Panel3)
        Me.pnl_Principal.Controls.Add(Me.Panel2)
        Me.pnl_Principal.Controls.Add(Me.Panel1)
        Me.pnl_Principal.Controls.Add(Me.lay_Produto)
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1134, 651)
        Me.pnl_Principal.TabIndex = 0
        '
        'Panel42
        '
        Me.Panel42.Controls.Add(Me.txt_OBS)
        Me.Panel42.Controls.Add(Me.Label2)
        Me.Panel42.Controls.Add(Me.btn_Mensagem_ICMS_TRR)
        Me.Panel42.Controls.Add(Me.btn_Regra_OBS)
        Me.Panel42.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel42.Location = New System.Drawing.Point(0, 1126)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(1117, 78)
        Me.Panel42.TabIndex = 67
        Me.Panel42.Tag = "tag_obs"
        '
        'btn_Mensagem_ICMS_TRR
        '
        Me.btn_Mensagem_ICMS_TRR.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Mensagem_ICMS_TRR.Location = New System.Drawing.Point(868, 2)
        Me.btn_Mensagem_ICMS_TRR.Name = "btn_Mensagem_ICMS_TRR"
        Me.btn_Mensagem_ICMS_TRR.Size = New System.Drawing.Size(25, 23)
        Me.btn_Mensagem_ICMS_TRR.TabIndex = 66
        Me.btn_Mensagem_ICMS_TRR.TabStop = False
        Me.btn_Mensagem_ICMS_TRR.Tag = "tag_obs"
        Me.btn_Mensagem_ICMS_TRR.Text = "..."
        Me.btn_Mensagem_ICMS_TRR.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Mensagem_ICMS_TRR.UseVisualStyleBackColor = True
        '
        'btn_Regra_OBS
        '
        Me.btn_Regra_OBS.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Regra_OBS.Location = New System.Drawing.Point(868, 26)
        Me.btn_Regra_OBS.Name = "btn_Regra_OBS"
        Me.btn_Regra_OBS.Size = New System.Drawing.Size(25, 23)
        Me.btn_Regra_OBS.TabIndex = 67
        Me.btn_Regra_OBS.TabStop = False
        Me.btn_Regra_OBS.Tag = "tag_obs"
        Me.btn_Regra_OBS.Text = "..."
        Me.btn_Regra_OBS.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Regra_OBS.UseVisualStyleBackColor = True
        '
        'pnl_TabelaContabil
        '
        Me.pnl_TabelaContabil.Controls.Add(Me.txt_TabelaContabil)
        Me.pnl_TabelaContabil.Controls.Add(Me.Label4)
        Me.pnl_TabelaContabil.Controls.Add(Me.btn_TabelaContabil)
        Me.pnl_TabelaContabil.Controls.Add(Me.lbl_TabelaContabil)
        Me.pnl_TabelaContabil.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_TabelaContabil.Location = New System.Drawing.Point(0, 1102)
        Me.pnl_TabelaContabil.Name = "pnl_TabelaContabil"
        Me.pnl_TabelaContabil.Size = New System.Drawing.Size(1117, 24)
        Me.pnl_TabelaContabil.TabIndex = 70
        Me.pnl_TabelaContabil.Tag = "tag_tabelaContabil"
        '
        'txt_TabelaContabil
        '
        Me.txt_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_TabelaContabil.Location = New System.Drawing.Point(167, 3)
        Me.txt_TabelaContabil.MaxLength = 7
        Me.txt_TabelaContabil.Name = "txt_TabelaContabil"
        Me.txt_TabelaContabil.Size = New System.Drawing.Size(60, 21)
        Me.txt_TabelaContabil.TabIndex = 62
        Me.txt_TabelaContabil.Tag = "tag_tabelaContabil"
        Me.txt_TabelaContabil.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(66, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 250
        Me.Label4.Tag = "tag_tabelaContabil"
        Me.Label4.Text = "Tabela Contábil"
        '
        'btn_TabelaContabil
        '
        Me.btn_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_TabelaContabil.Location = New System.Drawing.Point(227, 2)
        Me.btn_TabelaContabil.Name = "btn_TabelaContabil"
        Me.btn_TabelaContabil.Size = New System.Drawing.Size(25, 23)
        Me.btn_TabelaContabil.TabIndex = 63
        Me.btn_TabelaContabil.Tag = "tag_tabelaContabil"
        Me.btn_TabelaContabil.Text = "..."
        Me.btn_TabelaContabil.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_TabelaContabil.UseVisualStyleBackColor = True
        '
        'lbl_TabelaContabil
        '
        Me.lbl_TabelaContabil.AutoSize = True
        Me.lbl_TabelaContabil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_TabelaContabil.Location = New System.Drawing.Point(255, 7)
        Me.lbl_TabelaContabil.MinimumSize = New System.Drawing.Size(550, 0)
        Me.lbl_TabelaContabil.Name = "lbl_TabelaContabil"
        Me.lbl_TabelaContabil.Size = New System.Drawing.Size(550, 13)
        Me.lbl_TabelaContabil.TabIndex = 64
        Me.lbl_TabelaContabil.Tag = "tag_tabelaContabil"
        Me.lbl_TabelaContabil.Text = "TABELACONTABIL"
        '
        'Panel41
        '
        Me.Panel41.Controls.Add(Me.txt_OBSSped)
        Me.Panel41.Controls.Add(Me.Label9)
        Me.Panel41.Controls.Add(Me.btn_OBSSped)
        Me.Panel41.Controls.Add(Me.lbl_OBSSped)
        Me.Panel41.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel41.Location = New System.Drawing.Point(0, 1078)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(1117, 24)
        Me.Panel41.TabIndex = 65
        Me.Panel41.Tag = "tag_obssped"
        '
        'txt_OBSSped
        '
        Me.txt_OBSSped.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBSSped.Location = New System.Drawing.Point(167, 3)
        Me.txt_OBSSped.MaxLength = 7
        Me.txt_OBSSped.Name = "txt_OBSSped"
        Me.txt_OBSSped.Size = New System.Drawing.Size(60, 21)
        Me.txt_OBSSped.TabIndex = 62
        Me.txt_OBSSped.Tag = "tag_obssped"
        Me.txt_OBSSped.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(82, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 13)
        Me.Label9.TabIndex = 250
        Me.Label9.Tag = "tag_obssped"
        Me.Label9.Text = "Observação"
        '
        'btn_OBSSped
        '
        Me.btn_OBSSped.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OBSSped.Location = New System.Drawing.Point(227, 2)
        Me.btn_OBSSped.Name = "btn_OBSSped"
        Me.btn_OBSSped.Size = New System.Drawing.Size(25, 23)
        Me.btn_OBSSped.TabIndex = 63
        Me.btn_OBSSped.Tag = "tag_obssped"
        Me.btn_OBSSped.Text = "..."
        Me.btn_OBSSped.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_OBSSped.UseVisualStyleBackColor = True
        '
        'lbl_OBSSped
        '
        Me.lbl_OBSSped.AutoSize = True
        Me.lbl_OBSSped.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_OBSSped.Location = New System.Drawing.Point(255, 7)
        Me.lbl_OBSSped.MinimumSize = New System.Drawing.Size(550, 0)
        Me.lbl_OBSSped.Name = "lbl_OBSSped"
        Me.lbl_OBSSped.Size = New System.Drawing.Size(550, 13)
        Me.lbl_OBSSped.TabIndex = 64
        Me.lbl_OBSSped.Tag = ""
        Me.lbl_OBSSped.Text = "OBSERVACAO"
        '
        'Panel40
        '
        Me.Panel40.Controls.Add(Me.txt_UF_Embarque)
        Me.Panel40.Controls.Add(Me.lab_UF_Embarque)
        Me.Panel40.Controls.Add(Me.lbl_UF_Embarque)
        Me.Panel40.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel40.Location = New System.Drawing.Point(0, 1054)
        Me.Panel40.Name = "Panel40"
        Me.Panel40.Size = New System.Drawing.Size(1117, 24)
        Me.Panel40.TabIndex = 63
        Me.Panel40.Tag = "tag_uf_embarque"
        '
        'txt_UF_Embarque
        '
        Me.txt_UF_Embarque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_UF_Embarque.Location = New System.Drawing.Point(167, 3)
        Me.txt_UF_Embarque.MaxLength = 2
        Me.txt_UF_Embarque.Name = "txt_UF_Embarque"
        Me.txt_UF_Embarque.Size = New System.Drawing.Size(42, 21)
        Me.txt_UF_Embarque.TabIndex = 60
        Me.txt_UF_Embarque.Tag = "tag_uf_embarque"
        '
        'lab_UF_Embarque
        '
        Me.lab_UF_Embarque.AutoSize = True
        Me.lab_UF_Embarque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_UF_Embarque.Location = New System.Drawing.Point(18, 7)
        Me.lab_UF_Embarque.Name = "lab_UF_Embarque"
        Me.lab_UF_Embarque.Size = New System.Drawing.Size(129, 13)
        Me.lab_UF_Embarque.TabIndex = 242
        Me.lab_UF_Embarque.Tag = "tag_uf_embarque"
        Me.lab_UF_Embarque.Text = "UF Embarque Exportação"
        '
        'lbl_UF_Embarque
        '
        Me.lbl_UF_Embarque.AutoSize = True
        Me.lbl_UF_Embarque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UF_Embarque.Location = New System.Drawing.Point(211, 7)
        Me.lbl_UF_Embarque.Name = "lbl_UF_Embarque"
        Me.lbl_UF_Embarque.Size = New System.Drawing.Size(51, 13)
        Me.lbl_UF_Embarque.TabIndex = 61
        Me.lbl_UF_Embarque.Text = "ESTADO"
        Me.lbl_UF_Embarque.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel39
        '
        Me.Panel39.Controls.Add(Me.txt_Local_Embarque)
        Me.Panel39.Controls.Add(Me.lab_Local_Embarque)
        Me.Panel39.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel39.Location = New System.Drawing.Point(0, 1030)
        Me.Panel39.Name = "Panel39"
        Me.Panel39.Size = New System.Drawing.Size(1117, 24)
        Me.Panel39.TabIndex = 61
        Me.Panel39.Tag = "tag_local_embarque"
        '
        'txt_Local_Embarque
        '
        Me.txt_Local_Embarque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Local_Embarque.Location = New System.Drawing.Point(167, 3)
        Me.txt_Local_Embarque.MaxLength = 60
        Me.txt_Local_Embarque.Name = "txt_Local_Embarque"
        Me.txt_Local_Embarque.Size = New System.Drawing.Size(434, 21)
        Me.txt_Local_Embarque.TabIndex = 59
        Me.txt_Local_Embarque.Tag = "tag_local_embarque"
        '
        'lab_Local_Embarque
        '
        Me.lab_Local_Embarque.AutoSize = True
        Me.lab_Local_Embarque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Local_Embarque.Location = New System.Drawing.Point(7, 6)
        Me.lab_Local_Embarque.Name = "lab_Local_Embarque"
        Me.lab_Local_Embarque.Size = New System.Drawing.Size(140, 13)
        Me.lab_Local_Embarque.TabIndex = 241
        Me.lab_Local_Embarque.Tag = "tag_local_embarque"
        Me.lab_Local_Embarque.Text = "Local Embarque Exportação"
        '
        'Panel38
        '
        Me.Panel38.Controls.Add(Me.txt_Lacres)
        Me.Panel38.Controls.Add(Me.Label21)
        Me.Panel38.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel38.Location = New System.Drawing.Point(0, 1006)
        Me.Panel38.Name = "Panel38"
        Me.Panel38.Size = New System.Drawing.Size(1117, 24)
        Me.Panel38.TabIndex = 59
        Me.Panel38.Tag = "tag_lacres"
        '
        'txt_Lacres
        '
        Me.txt_Lacres.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Lacres.Location = New System.Drawing.Point(167, 3)
        Me.txt_Lacres.MaxLength = 60
        Me.txt_Lacres.Name = "txt_Lacres"
        Me.txt_Lacres.Size = New System.Drawing.Size(700, 21)
        Me.txt_Lacres.TabIndex = 58
        Me.txt_Lacres.Tag = "tag_lacres"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(49, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(98, 13)
        Me.Label21.TabIndex = 186
        Me.Label21.Tag = "tag_lacres"
        Me.Label21.Text = "Número dos Lacres"
        '
        'Panel37
        '
        Me.Panel37.Controls.Add(Me.txt_PrDesconto_Financeiro)
        Me.Panel37.Controls.Add(Me.Label126)
        Me.Panel37.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel37.Location = New System.Drawing.Point(0, 982)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(1117, 24)
        Me.Panel37.TabIndex = 57
        Me.Panel37.Tag = "tag_PrDesconto_Financeiro"
        '
        'txt_PrDesconto_Financeiro
        '
        Me.txt_PrDesconto_Financeiro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto_Financeiro.Location = New System.Drawing.Point(167, 3)
        Me.txt_PrDesconto_Financeiro.Name = "txt_PrDesconto_Financeiro"
        Me.txt_PrDesconto_Financeiro.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrDesconto_Financeiro.TabIndex = 57
        Me.txt_PrDesconto_Financeiro.Tag = "tag_PrDesconto_Financeiro"
        Me.txt_PrDesconto_Financeiro.Text = "0,00"
        Me.txt_PrDesconto_Financeiro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label126
        '
        Me.Label126.AutoSize = True
        Me.Label126.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label126.Location = New System.Drawing.Point(13, 7)
        Me.Label126.Name = "Label126"
        Me.Label126.Size = New System.Drawing.Size(134, 13)
        Me.Label126.TabIndex = 261
        Me.Label126.Tag = "tag_PrDesconto_Financeiro"
        Me.Label126.Text = "% Desconto Financeiro NF"
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.txt_VlCotacao)
        Me.Panel36.Controls.Add(Me.Label5)
        Me.Panel36.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel36.Location = New System.Drawing.Point(0, 958)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(1117, 24)
        Me.Panel36.TabIndex = 55
        Me.Panel36.Tag = "tag_vlcotacao"
        '
        'txt_VlCotacao
        '
        Me.txt_VlCotacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlCotacao.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlCotacao.Name = "txt_VlCotacao"
        Me.txt_VlCotacao.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlCotacao.TabIndex = 56
        Me.txt_VlCotacao.Tag = "tag_vlcotacao"
        Me.txt_VlCotacao.Text = "0,00"
        Me.txt_VlCotacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(65, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 237
        Me.Label5.Tag = "tag_vlcotacao"
        Me.Label5.Text = "Cotação Moeda"
        '
        'Panel35
        '
        Me.Panel35.Controls.Add(Me.txt_VlSeguro)
        Me.Panel35.Controls.Add(Me.Label33)
        Me.Panel35.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel35.Location = New System.Drawing.Point(0, 934)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(1117, 24)
        Me.Panel35.TabIndex = 53
        Me.Panel35.Tag = "tag_vlseguro"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.txt_VlOutras)
        Me.Panel34.Controls.Add(Me.Label34)
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel34.Location = New System.Drawing.Point(0, 910)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(1117, 24)
        Me.Panel34.TabIndex = 51
        Me.Panel34.Tag = "tag_vloutras"
        '
        'pnl_Desconto
        '
        Me.pnl_Desconto.Controls.Add(Me.txt_VlDesconto)
        Me.pnl_Desconto.Controls.Add(Me.Label30)
        Me.pnl_Desconto.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Desconto.Location = New System.Drawing.Point(0, 886)
        Me.pnl_Desconto.Name = "pnl_Desconto"
        Me.pnl_Desconto.Size = New System.Drawing.Size(1117, 24)
        Me.pnl_Desconto.TabIndex = 49
        Me.pnl_Desconto.Tag = "tag_vldesconto"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.txt_tomador_Frete)
        Me.Panel32.Controls.Add(Me.lbl_tomador_Frete)
        Me.Panel32.Controls.Add(Me.btn_tomador_Frete)
        Me.Panel32.Controls.Add(Me.Label48)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(0, 862)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(1117, 24)
        Me.Panel32.TabIndex = 47
        Me.Panel32.Tag = "tag_fomador_Frete"
        '
        'txt_tomador_Frete
        '
        Me.txt_tomador_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_tomador_Frete.Location = New System.Drawing.Point(167, 3)
        Me.txt_tomador_Frete.Name = "txt_tomador_Frete"
        Me.txt_tomador_Frete.Size = New System.Drawing.Size(60, 21)
        Me.txt_tomador_Frete.TabIndex = 51
        Me.txt_tomador_Frete.Tag = "tag_fomador_Frete"
        Me.txt_tomador_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_tomador_Frete
        '
        Me.lbl_tomador_Frete.AutoSize = True
        Me.lbl_tomador_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_tomador_Frete.Location = New System.Drawing.Point(255, 6)
        Me.lbl_tomador_Frete.Name = "lbl_tomador_Frete"
        Me.lbl_tomador_Frete.Size = New System.Drawing.Size(100, 13)
        Me.lbl_tomador_Frete.TabIndex = 265
        Me.lbl_tomador_Frete.Text = "TOMADOR FRETE"
        '
        'btn_tomador_Frete
        '
        Me.btn_tomador_Frete.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_tomador_Frete.Location = New System.Drawing.Point(227, 2)
        Me.btn_tomador_Frete.Name = "btn_tomador_Frete"
        Me.btn_tomador_Frete.Size = New System.Drawing.Size(25, 23)
        Me.btn_tomador_Frete.TabIndex = 52
        Me.btn_tomador_Frete.TabStop = False
        Me.btn_tomador_Frete.Tag = "tag_fomador_Frete"
        Me.btn_tomador_Frete.Text = "..."
        Me.btn_tomador_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_tomador_Frete.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(69, 7)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(78, 13)
        Me.Label48.TabIndex = 264
        Me.Label48.Tag = "tag_fomador_Frete"
        Me.Label48.Text = "Tomador Frete"
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.txt_VlFrete_FOB)
        Me.Panel31.Controls.Add(Me.Label49)
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel31.Location = New System.Drawing.Point(0, 838)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(1117, 24)
        Me.Panel31.TabIndex = 45
        Me.Panel31.Tag = "tag_vlfrete_fob"
        '
        'txt_VlFrete_FOB
        '
        Me.txt_VlFrete_FOB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFrete_FOB.Location = New System.Drawing.Point(167, 3)
        Me.txt_VlFrete_FOB.Name = "txt_VlFrete_FOB"
        Me.txt_VlFrete_FOB.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlFrete_FOB.TabIndex = 50
        Me.txt_VlFrete_FOB.Tag = "tag_vlfrete_fob"
        Me.txt_VlFrete_FOB.Text = "0,00"
        Me.txt_VlFrete_FOB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(64, 7)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(83, 13)
        Me.Label49.TabIndex = 184
        Me.Label49.Tag = "tag_vlfrete_fob"
        Me.Label49.Text = "Valor Frete FOB"
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.txt_VlFrete_NF)
        Me.Panel30.Controls.Add(Me.Label35)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel30.Location = New System.Drawing.Point(0, 814)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(1117, 24)
        Me.Panel30.TabIndex = 43
        Me.Panel30.Tag = "tag_vlfrete_nf"
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.ed_NrPeso_Destino)
        Me.Panel29.Controls.Add(Me.Label46)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel29.Location = New System.Drawing.Point(0, 790)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(1117, 24)
        Me.Panel29.TabIndex = 41
        Me.Panel29.Tag = "tag_NrPeso_Destino"
        '
        'ed_NrPeso_Destino
        '
        Me.ed_NrPeso_Destino.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrPeso_Destino.Location = New System.Drawing.Point(167, 3)
        Me.ed_NrPeso_Destino.Name = "ed_NrPeso_Destino"
        Me.ed_NrPeso_Destino.Size = New System.Drawing.Size(86, 21)
        Me.ed_NrPeso_Destino.TabIndex = 48
        Me.ed_NrPeso_Destino.Tag = "tag_NrPeso_Destino"
        Me.ed_NrPeso_Destino.Text = "0,00"
        Me.ed_NrPeso_Destino.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(63, 7)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(84, 13)
        Me.Label46.TabIndex = 194
        Me.Label46.Tag = "tag_NrPeso_Destino"
        Me.Label46.Text = "Peso no Destino"
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.txt_NrPeso_Bruto)
        Me.Panel28.Controls.Add(Me.Label41)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 766)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(1117, 24)
        Me.Panel28.TabIndex = 39
        Me.Panel28.Tag = "tag_nrpeso_bruto"
        '
        'txt_NrPeso_Bruto
        '
        Me.txt_NrPeso_Bruto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Bruto.Location = New System.Drawing.Point(167, 3)
        Me.txt_NrPeso_Bruto.Name = "txt_NrPeso_Bruto"
        Me.txt_NrPeso_Bruto.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Bruto.TabIndex = 47
        Me.txt_NrPeso_Bruto.Tag = "tag_nrpeso_bruto"
        Me.txt_NrPeso_Bruto.Text = "0,00"
        Me.txt_NrPeso_Bruto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(88, 7)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(59, 13)
        Me.Label41.TabIndex = 126
        Me.Label41.Tag = "tag_nrpeso_bruto"
        Me.Label41.Text = "Peso Bruto"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.txt_NrPeso_Liquido)
        Me.Panel27.Controls.Add(Me.Label40)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Location = New System.Drawing.Point(0, 742)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(1117, 24)
        Me.Panel27.TabIndex = 37
        Me.Panel27.Tag = "tag_nrpeso_liquido"
        '
        'txt_NrPeso_Liquido
        '
        Me.txt_NrPeso_Liquido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Liquido.Location = New System.Drawing.Point(167, 3)
        Me.txt_NrPeso_Liquido.Name = "txt_NrPeso_Liquido"
        Me.txt_NrPeso_Liquido.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Liquido.TabIndex = 46
        Me.txt_NrPeso_Liquido.Tag = "tag_nrpeso_liquido"
        Me.txt_NrPeso_Liquido.Text = "0,00"
        Me.txt_NrPeso_Liquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(81, 7)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(66, 13)
        Me.Label40.TabIndex = 127
        Me.Label40.Tag = "tag_nrpeso_liquido"
        Me.Label40.Text = "Peso Líquido"
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.txt_QtdeVolumes)
        Me.Panel26.Controls.Add(Me.Label42)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 718)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(1117, 24)
        Me.Panel26.TabIndex = 35
        Me.Panel26.Tag = "tag_qtdevolumes"
        '
        'txt_QtdeVolumes
        '
        Me.txt_QtdeVolumes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_QtdeVolumes.Location = New System.Drawing.Point(167, 3)
        Me.txt_QtdeVolumes.Name = "txt_QtdeVolumes"
        Me.txt_QtdeVolumes.Size = New System.Drawing.Size(86, 21)
        Me.txt_QtdeVolumes.TabIndex = 45
        Me.txt_QtdeVolumes.Tag = "tag_qtdevolumes"
        Me.txt_QtdeVolumes.Text = "0,00"
        Me.txt_QtdeVolumes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(70, 7)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(77, 13)
        Me.Label42.TabIndex = 125
        Me.Label42.Tag = "tag_qtdevolumes"
        Me.Label42.Text = "Qtde. Volumes"
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.txt_NrOrdemCarregamento)
        Me.Panel25.Controls.Add(Me.Label47)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 694)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(1117, 24)
        Me.Panel25.TabIndex = 33
        Me.Panel25.Tag = "tag_nrordem_carregamento"
        '
        'txt_NrOrdemCarregamento
        '
        Me.txt_NrOrdemCarregamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrOrdemCarregamento.Location = New System.Drawing.Point(167, 3)
        Me.txt_NrOrdemCarregamento.MaxLength = 100
        Me.txt_NrOrdemCarregamento.Name = "txt_NrOrdemCarregamento"
        Me.txt_NrOrdemCarregamento.Size = New System.Drawing.Size(353, 21)
        Me.txt_NrOrdemCarregamento.TabIndex = 44
        Me.txt_NrOrdemCarregamento.Tag = "tag_nrordem_carregamento"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(18, 6)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(129, 13)
        Me.Label47.TabIndex = 259
        Me.Label47.Tag = "tag_nrordem_carregamento"
        Me.Label47.Text = "Nr. Ordem Carregamento"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.txt_NrVolumes)
        Me.Panel24.Controls.Add(Me.Label8)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel24.Location = New System.Drawing.Point(0, 670)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(1117, 24)
        Me.Panel24.TabIndex = 31
        Me.Panel24.Tag = "tag_nrVolumes"
        '
        'txt_NrVolumes
        '
        Me.txt_NrVolumes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrVolumes.Location = New System.Drawing.Point(167, 3)
        Me.txt_NrVolumes.MaxLength = 60
        Me.txt_NrVolumes.Name = "txt_NrVolumes"
        Me.txt_NrVolumes.Size = New System.Drawing.Size(353, 21)
        Me.txt_NrVolumes.TabIndex = 43
        Me.txt_NrVolumes.Tag = "tag_nrVolumes"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(44, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 13)
        Me.Label8.TabIndex = 247
        Me.Label8.Tag = "tag_nrVolumes"
        Me.Label8.Text = "Numeração Volumes"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.txt_NrOrdemCompra)
        Me.Panel23.Controls.Add(Me.lab_NrOrdemCompra)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 646)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(1117, 24)
        Me.Panel23.TabIndex = 29
        Me.Panel23.Tag = "tag_nrordem_compra"
        '
        'txt_NrOrdemCompra
        '
        Me.txt_NrOrdemCompra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrOrdemCompra.Location = New System.Drawing.Point(167, 3)
        Me.txt_NrOrdemCompra.MaxLength = 100
        Me.txt_NrOrdemCompra.Name = "txt_NrOrdemCompra"
        Me.txt_NrOrdemCompra.Size = New System.Drawing.Size(353, 21)
        Me.txt_NrOrdemCompra.TabIndex = 42
        Me.txt_NrOrdemCompra.Tag = "tag_nrordem_compra"
        '
        'lab_NrOrdemCompra
        '
        Me.lab_NrOrdemCompra.AutoSize = True
        Me.lab_NrOrdemCompra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_NrOrdemCompra.Location = New System.Drawing.Point(35, 6)
        Me.lab_NrOrdemCompra.Name = "lab_NrOrdemCompra"
        Me.lab_NrOrdemCompra.Size = New System.Drawing.Size(112, 13)
        Me.lab_NrOrdemCompra.TabIndex = 188
        Me.lab_NrOrdemCompra.Tag = "tag_nrordem_compra"
        Me.lab_NrOrdemCompra.Text = "Nr. Ordem de Compra"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.txt_Marca)
        Me.Panel22.Controls.Add(Me.Label15)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 622)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(1117, 24)
        Me.Panel22.TabIndex = 27
        Me.Panel22.Tag = "tag_marca"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txt_Especie)
        Me.Panel21.Controls.Add(Me.Label14)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 598)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(1117, 24)
        Me.Panel21.TabIndex = 25
        Me.Panel21.Tag = "tag_especie"
        '
        'Pnl_Destino_Operacao
        '
        Me.Pnl_Destino_Operacao.Controls.Add(Me.cmb_Nr_Destino_Operacao)
        Me.Pnl_Destino_Operacao.Controls.Add(Me.Label3)
        Me.Pnl_Destino_Operacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pnl_Destino_Operacao.Location = New System.Drawing.Point(0, 574)
        Me.Pnl_Destino_Operacao.Name = "Pnl_Destino_Operacao"
        Me.Pnl_Destino_Operacao.Size = New System.Drawing.Size(1117, 24)
        Me.Pnl_Destino_Operacao.TabIndex = 69
        Me.Pnl_Destino_Operacao.Tag = "tag_especie"
        '
        'cmb_Nr_Destino_Operacao
        '
        Me.cmb_Nr_Destino_Operacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Nr_Destino_Operacao.Enabled = False
        Me.cmb_Nr_Destino_Operacao.FormattingEnabled = True
        Me.cmb_Nr_Destino_Operacao.Items.AddRange(New Object() {"0 - Não Configurado", "1 - Operação Interna", "2 - Operação Interestadual", "3 - Operação com Exterior"})
        Me.cmb_Nr_Destino_Operacao.Location = New System.Drawing.Point(168, 3)
        Me.cmb_Nr_Destino_Operacao.Name = "cmb_Nr_Destino_Operacao"
        Me.cmb_Nr_Destino_Operacao.Size = New System.Drawing.Size(269, 21)
        Me.cmb_Nr_Destino_Operacao.TabIndex = 87
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(39, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 13)
        Me.Label3.TabIndex = 86
        Me.Label3.Tag = "tag_Destino_Operacao"
        Me.Label3.Text = "Destino da Operação"
        '
        'pnl_Ind_Pres
        '
        Me.pnl_Ind_Pres.Controls.Add(Me.cmb_Nr_Ind_Pres)
        Me.pnl_Ind_Pres.Controls.Add(Me.Label300)
        Me.pnl_Ind_Pres.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Ind_Pres.Location = New System.Drawing.Point(0, 550)
        Me.pnl_Ind_Pres.Name = "pnl_Ind_Pres"
        Me.pnl_Ind_Pres.Size = New System.Drawing.Size(1117, 24)
        Me.pnl_Ind_Pres.TabIndex = 68
        Me.pnl_Ind_Pres.Tag = "tag_especie"
        '
        'cmb_Nr_Ind_Pres
        '
        Me.cmb_Nr_Ind_Pres.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Nr_Ind_Pres.FormattingEnabled = True
        Me.cmb_Nr_Ind_Pres.Items.AddRange(New Object() {"0 - Não se aplica", "1 - Operação presencial", "2 - Operação não presencial, pela Internet", "3 - Operação não presencial, Teleatendimento", "4 - NFC-e em operação com entrega a domicílio", "9 - Operação não presencial, outros"})
        Me.cmb_Nr_Ind_Pres.Location = New System.Drawing.Point(168, 3)
        Me.cmb_Nr_Ind_Pres.Name = "cmb_Nr_Ind_Pres"
        Me.cmb_Nr_Ind_Pres.Size = New System.Drawing.Size(269, 21)
        Me.cmb_Nr_Ind_Pres.TabIndex = 87
        '
        'Label300
        '
        Me.Label300.AutoSize = True
        Me.Label300.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label300.Location = New System.Drawing.Point(33, 6)
        Me.Label300.Name = "Label300"
        Me.Label300.Size = New System.Drawing.Size(114, 13)
        Me.Label300.TabIndex = 86
        Me.Label300.Tag = "tag_indicador_presenca"
        Me.Label300.Text = "Indicador de Presença"
        '
        'pnl_Tabela_Preco
        '
        Me.pnl_Tabela_Preco.Controls.Add(Me.Label17)
        Me.pnl_Tabela_Preco.Controls.Add(Me.txt_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.btn_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.lbl_Tabela_Preco)
        Me.pnl_Tabela_Preco.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tabela_Preco.Location = New System.Drawing.Point(0, 526)
        Me.pnl_Tabela_Preco.Name = "pnl_Tabela_Preco"
        Me.pnl_Tabela_Preco.Size = New System.Drawing.Size(1117, 24)
        Me.pnl_Tabela_Preco.TabIndex = 23
        Me.pnl_Tabela_Preco.Tag = "tag_Tabela_Preco"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(78, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 13)
        Me.Label17.TabIndex = 299
        Me.Label17.Tag = "tag_Tabela_Preco"
        Me.Label17.Text = "Tabela Preço"
        '
        'txt_Tabela_Preco
        '
        Me.txt_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tabela_Preco.Location = New System.Drawing.Point(168, 3)
        Me.txt_Tabela_Preco.Name = "txt_Tabela_Preco"
        Me.txt_Tabela_Preco.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tabela_Preco.TabIndex = 39
        Me.txt_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.txt_Tabela_Preco.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Tabela_Preco
        '
        Me.btn_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tabela_Preco.Location = New System.Drawing.Point(228, 2)
        Me.btn_Tabela_Preco.Name = "btn_Tabela_Preco"
        Me.btn_Tabela_Preco.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tabela_Preco.TabIndex = 245
        Me.btn_Tabela_Preco.TabStop = False
        Me.btn_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.btn_Tabela_Preco.Text = "..."
        Me.btn_Tabela_Preco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tabela_Preco.UseVisualStyleBackColor = True
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.AutoSize = True
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(88, 13)
        Me.lbl_Tabela_Preco.TabIndex = 247
        Me.lbl_Tabela_Preco.Text = "TABELA PRECO"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.Label19)
        Me.Panel20.Controls.Add(Me.txt_Vendedor_Indicador_Venda)
        Me.Panel20.Controls.Add(Me.btn_Indicador_Venda)
        Me.Panel20.Controls.Add(Me.lbl_Vendedor_Indicador_Venda)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 502)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1117, 24)
        Me.Panel20.TabIndex = 21
        Me.Panel20.Tag = "tag_Vendedor_Indicador_Venda"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(62, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(85, 13)
        Me.Label19.TabIndex = 300
        Me.Label19.Tag = "tag_Vendedor_Indicador_Venda"
        Me.Label19.Text = "Indicador Venda"
        '
        'txt_Vendedor_Indicador_Venda
        '
        Me.txt_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(167, 3)
        Me.txt_Vendedor_Indicador_Venda.Name = "txt_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor_Indicador_Venda.TabIndex = 38
        Me.txt_Vendedor_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Indicador_Venda
        '
        Me.btn_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Indicador_Venda.Location = New System.Drawing.Point(227, 2)
        Me.btn_Indicador_Venda.Name = "btn_Indicador_Venda"
        Me.btn_Indicador_Venda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Indicador_Venda.TabIndex = 39
        Me.btn_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.btn_Indicador_Venda.Text = "..."
        Me.btn_Indicador_Venda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Indicador_Venda.UseVisualStyleBackColor = True
        '
        'lbl_Vendedor_Indicador_Venda
        '
        Me.lbl_Vendedor_Indicador_Venda.AutoSize = True
        Me.lbl_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Vendedor_Indicador_Venda.Name = "lbl_Vendedor_Indicador_Venda"
        Me.lbl_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(171, 13)
        Me.lbl_Vendedor_Indicador_Venda.TabIndex = 269
        Me.lbl_Vendedor_Indicador_Venda.Text = "VENDEDOR INDICADOR VENDA"
        '
        'Panel_Moeda
        '
        Me.Panel_Moeda.Controls.Add(Me.Label23)
        Me.Panel_Moeda.Controls.Add(Me.txt_Moeda)
        Me.Panel_Moeda.Controls.Add(Me.btn_Moeda)
        Me.Panel_Moeda.Controls.Add(Me.lbl_Moeda)
        Me.Panel_Moeda.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Moeda.Location = New System.Drawing.Point(0, 478)
        Me.Panel_Moeda.Name = "Panel_Moeda"
        Me.Panel_Moeda.Size = New System.Drawing.Size(1117, 24)
        Me.Panel_Moeda.TabIndex = 20
        Me.Panel_Moeda.Tag = "tag_moeda"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(108, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(39, 13)
        Me.Label23.TabIndex = 301
        Me.Label23.Tag = "tag_Moeda"
        Me.Label23.Text = "Moeda"
        '
        'txt_Moeda
        '
        Me.txt_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Moeda.Location = New System.Drawing.Point(167, 3)
        Me.txt_Moeda.Name = "txt_Moeda"
        Me.txt_Moeda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Moeda.TabIndex = 36
        Me.txt_Moeda.Tag = "tag_Moeda"
        Me.txt_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Moeda
        '
        Me.btn_Moeda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Moeda.Location = New System.Drawing.Point(227, 2)
        Me.btn_Moeda.Name = "btn_Moeda"
        Me.btn_Moeda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Moeda.TabIndex = 37
        Me.btn_Moeda.Tag = "tag_Moeda"
        Me.btn_Moeda.Text = "..."
        Me.btn_Moeda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Moeda.UseVisualStyleBackColor = True
        '
        'lbl_Moeda
        '
        Me.lbl_Moeda.AutoSize = True
        Me.lbl_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Moeda.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Moeda.Name = "lbl_Moeda"
        Me.lbl_Moeda.Size = New System.Drawing.Size(47, 13)
        Me.lbl_Moeda.TabIndex = 198
        Me.lbl_Moeda.Text = "MOEDA"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.txt_Transportador_Redespacho)
        Me.Panel18.Controls.Add(Me.lbl_Transportador_Redespacho)
        Me.Panel18.Controls.Add(Me.btn_Transportador_Redespacho)
        Me.Panel18.Controls.Add(Me.Label45)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 454)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(1117, 24)
        Me.Panel18.TabIndex = 19
        Me.Panel18.Tag = "tag_transportador_redespacho"
        '
        'txt_Transportador_Redespacho
        '
        Me.txt_Transportador_Redespacho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transportador_Redespacho.Location = New System.Drawing.Point(167, 3)
        Me.txt_Transportador_Redespacho.Name = "txt_Transportador_Redespacho"
        Me.txt_Transportador_Redespacho.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transportador_Redespacho.TabIndex = 34
        Me.txt_Transportador_Redespacho.Tag = "tag_transportador_redespacho"
        Me.txt_Transportador_Redespacho.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Transportador_Redespacho
        '
        Me.lbl_Transportador_Redespacho.AutoSize = True
        Me.lbl_Transportador_Redespacho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Transportador_Redespacho.Location = New System.Drawing.Point(255, 6)
        Me.lbl_Transportador_Redespacho.Name = "lbl_Transportador_Redespacho"
        Me.lbl_Transportador_Redespacho.Size = New System.Drawing.Size(182, 13)
        Me.lbl_Transportador_Redespacho.TabIndex = 192
        Me.lbl_Transportador_Redespacho.Text = "TRANSPORTADOR REDESPACHO"
        '
        'btn_Transportador_Redespacho
        '
        Me.btn_Transportador_Redespacho.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transportador_Redespacho.Location = New System.Drawing.Point(227, 2)
        Me.btn_Transportador_Redespacho.Name = "btn_Transportador_Redespacho"
        Me.btn_Transportador_Redespacho.Size = New System.Drawing.Size(25, 23)
        Me.btn_Transportador_Redespacho.TabIndex = 35
        Me.btn_Transportador_Redespacho.TabStop = False
        Me.btn_Transportador_Redespacho.Tag = "tag_transportador_redespacho"
        Me.btn_Transportador_Redespacho.Text = "..."
        Me.btn_Transportador_Redespacho.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transportador_Redespacho.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(9, 7)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(138, 13)
        Me.Label45.TabIndex = 191
        Me.Label45.Tag = "tag_transportador_redespacho"
        Me.Label45.Text = "Transportador Redespacho"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Label38)
        Me.Panel17.Controls.Add(Me.txt_Veiculo)
        Me.Panel17.Controls.Add(Me.lbl_Veiculo)
        Me.Panel17.Controls.Add(Me.btn_Veiculo)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel17.Location = New System.Drawing.Point(0, 430)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(1117, 24)
        Me.Panel17.TabIndex = 18
        Me.Panel17.Tag = "tag_veiculo"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(107, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(40, 13)
        Me.Label38.TabIndex = 302
        Me.Label38.Tag = "tag_veiculo"
        Me.Label38.Text = "Veículo"
        '
        'txt_Veiculo
        '
        Me.txt_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Veiculo.Location = New System.Drawing.Point(167, 3)
        Me.txt_Veiculo.Name = "txt_Veiculo"
        Me.txt_Veiculo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Veiculo.TabIndex = 32
        Me.txt_Veiculo.Tag = "tag_veiculo"
        Me.txt_Veiculo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Veiculo
        '
        Me.lbl_Veiculo.AutoSize = True
        Me.lbl_Veiculo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Veiculo.Location = New System.Drawing.Point(255, 6)
        Me.lbl_Veiculo.Name = "lbl_Veiculo"
        Me.lbl_Veiculo.Size = New System.Drawing.Size(54, 13)
        Me.lbl_Veiculo.TabIndex = 105
        Me.lbl_Veiculo.Text = "VEICULO"
        '
        'btn_Veiculo
        '
        Me.btn_Veiculo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Veiculo.Location = New System.Drawing.Point(227, 2)
        Me.btn_Veiculo.Name = "btn_Veiculo"
        Me.btn_Veiculo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Veiculo.TabIndex = 33
        Me.btn_Veiculo.TabStop = False
        Me.btn_Veiculo.Tag = "tag_veiculo"
        Me.btn_Veiculo.Text = "..."
        Me.btn_Veiculo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Veiculo.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.Label50)
        Me.Panel16.Controls.Add(Me.txt_Transportador)
        Me.Panel16.Controls.Add(Me.lbl_Transportador)
        Me.Panel16.Controls.Add(Me.btn_Transportador)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 406)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1117, 24)
        Me.Panel16.TabIndex = 17
        Me.Panel16.Tag = "tag_transportador"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(71, 6)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(76, 13)
        Me.Label50.TabIndex = 303
        Me.Label50.Tag = "tag_transportador"
        Me.Label50.Text = "Transportador"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txt_Frete)
        Me.Panel15.Controls.Add(Me.Label39)
        Me.Panel15.Controls.Add(Me.btn_Frete)
        Me.Panel15.Controls.Add(Me.lbl_Frete)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 382)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1117, 24)
        Me.Panel15.TabIndex = 16
        '
        'txt_Frete
        '
        Me.txt_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Frete.Location = New System.Drawing.Point(167, 3)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 21)
        Me.txt_Frete.TabIndex = 28
        Me.txt_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(110, 7)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(37, 13)
        Me.Label39.TabIndex = 169
        Me.Label39.Text = "Frete"
        '
        'btn_Frete
        '
        Me.btn_Frete.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Frete.Location = New System.Drawing.Point(227, 2)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(25, 23)
        Me.btn_Frete.TabIndex = 29
        Me.btn_Frete.TabStop = False
        Me.btn_Frete.Text = "..."
        Me.btn_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Frete.UseVisualStyleBackColor = True
        '
        'lbl_Frete
        '
        Me.lbl_Frete.AutoSize = True
        Me.lbl_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Frete.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(40, 13)
        Me.lbl_Frete.TabIndex = 170
        Me.lbl_Frete.Text = "FRETE"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.txt_Hora_Saida)
        Me.Panel14.Controls.Add(Me.Label13)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 358)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1117, 24)
        Me.Panel14.TabIndex = 15
        Me.Panel14.Tag = "tag_hora_saida"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.lbl_Convenio)
        Me.Panel13.Controls.Add(Me.txt_DtSaida)
        Me.Panel13.Controls.Add(Me.Label11)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 334)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1117, 24)
        Me.Panel13.TabIndex = 14
        Me.Panel13.Tag = "tag_dtsaida"
        '
        'lbl_Convenio
        '
        Me.lbl_Convenio.AutoSize = True
        Me.lbl_Convenio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Convenio.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Convenio.Name = "lbl_Convenio"
        Me.lbl_Convenio.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Convenio.TabIndex = 82
        Me.lbl_Convenio.Text = "CONVENIO"
        Me.lbl_Convenio.Visible = False
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.txt_DtEmissao)
        Me.Panel12.Controls.Add(Me.Label12)
        Me.Panel12.Controls.Add(Me.lbl_Orcamento)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 310)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1117, 24)
        Me.Panel12.TabIndex = 13
        '
        'lbl_Orcamento
        '
        Me.lbl_Orcamento.AutoSize = True
        Me.lbl_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Orcamento.LinkColor = System.Drawing.Color.RoyalBlue
        Me.lbl_Orcamento.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Orcamento.Name = "lbl_Orcamento"
        Me.lbl_Orcamento.Size = New System.Drawing.Size(76, 13)
        Me.lbl_Orcamento.TabIndex = 270
        Me.lbl_Orcamento.TabStop = True
        Me.lbl_Orcamento.Text = "ORÇAMENTO"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.Label52)
        Me.Panel11.Controls.Add(Me.txt_FrPagto)
        Me.Panel11.Controls.Add(Me.lbl_FrPagto)
        Me.Panel11.Controls.Add(Me.btn_FrPagto)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 286)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1117, 24)
        Me.Panel11.TabIndex = 12
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(36, 6)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(111, 13)
        Me.Label52.TabIndex = 246
        Me.Label52.Text = "Forma Pagamento"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Label53)
        Me.Panel10.Controls.Add(Me.txt_Carteira)
        Me.Panel10.Controls.Add(Me.lbl_Carteira)
        Me.Panel10.Controls.Add(Me.btn_Carteira)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 262)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1117, 24)
        Me.Panel10.TabIndex = 11
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(94, 6)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(53, 13)
        Me.Label53.TabIndex = 247
        Me.Label53.Text = "Carteira"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.ed_NrProtocoloNFE)
        Me.Panel9.Controls.Add(Me.Label36)
        Me.Panel9.Controls.Add(Me.lbl_RPS)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 238)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1117, 24)
        Me.Panel9.TabIndex = 10
        '
        'lbl_RPS
        '
        Me.lbl_RPS.AutoSize = True
        Me.lbl_RPS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RPS.Location = New System.Drawing.Point(334, 7)
        Me.lbl_RPS.Name = "lbl_RPS"
        Me.lbl_RPS.Size = New System.Drawing.Size(29, 13)
        Me.lbl_RPS.TabIndex = 20
        Me.lbl_RPS.Text = "RPS"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.ed_Status_NFE)
        Me.Panel8.Controls.Add(Me.Label32)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 214)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1117, 24)
        Me.Panel8.TabIndex = 9
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.ed_NFE)
        Me.Panel7.Controls.Add(Me.Label31)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 190)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1117, 24)
        Me.Panel7.TabIndex = 8
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txt_Tipo_NFe)
        Me.Panel6.Controls.Add(Me.lbl_Tipo_NFe)
        Me.Panel6.Controls.Add(Me.btn_Tipo_NFe)
        Me.Panel6.Controls.Add(Me.Label43)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 166)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1117, 24)
        Me.Panel6.TabIndex = 7
        '
        'txt_Tipo_NFe
        '
        Me.txt_Tipo_NFe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_NFe.Location = New System.Drawing.Point(167, 3)
        Me.txt_Tipo_NFe.Name = "txt_Tipo_NFe"
        Me.txt_Tipo_NFe.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_NFe.TabIndex = 15
        Me.txt_Tipo_NFe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tipo_NFe
        '
        Me.lbl_Tipo_NFe.AutoSize = True
        Me.lbl_Tipo_NFe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_NFe.Location = New System.Drawing.Point(255, 7)
        Me.lbl_Tipo_NFe.Name = "lbl_Tipo_NFe"
        Me.lbl_Tipo_NFe.Size = New System.Drawing.Size(73, 13)
        Me.lbl_Tipo_NFe.TabIndex = 18
        Me.lbl_Tipo_NFe.Text = "TIPO DE NFE"
        '
        'btn_Tipo_NFe
        '
        Me.btn_Tipo_NFe.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_NFe.Location = New System.Drawing.Point(227, 2)
        Me.btn_Tipo_NFe.Name = "btn_Tipo_NFe"
        Me.btn_Tipo_NFe.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_NFe.TabIndex = 16
        Me.btn_Tipo_NFe.TabStop = False
        Me.btn_Tipo_NFe.Text = "..."
        Me.btn_Tipo_NFe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_NFe.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(94, 7)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(53, 13)
        Me.Label43.TabIndex = 145
        Me.Label43.Text = "Tipo NF-e"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ed_Documento)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.lbl_Cod_Modelo)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 142)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1117, 24)
        Me.Panel5.TabIndex = 6
        '
        'lbl_Cod_Modelo
        '
        Me.lbl_Cod_Modelo.AutoSize = True
        Me.lbl_Cod_Modelo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod_Modelo.Location = New System.Drawing.Point(227, 6)
        Me.lbl_Cod_Modelo.Name = "lbl_Cod_Modelo"
        Me.lbl_Cod_Modelo.Size = New System.Drawing.Size(79, 13)
        Me.lbl_Cod_Modelo.TabIndex = 14
        Me.lbl_Cod_Modelo.Text = "CÓD MODELO"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txt_SerieNF)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Controls.Add(Me.lbl_SerieNF)
        Me.Panel4.Controls.Add(Me.btn_SerieNF)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 118)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1117, 24)
        Me.Panel4.TabIndex = 5
        '
        'txt_SerieNF
        '
        Me.txt_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SerieNF.Location = New System.Drawing.Point(167, 3)
        Me.txt_SerieNF.Name = "txt_SerieNF"
        Me.txt_SerieNF.Size = New System.Drawing.Size(60, 21)
        Me.txt_SerieNF.TabIndex = 11
        Me.txt_SerieNF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(48, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(99, 13)
        Me.Label10.TabIndex = 173
        Me.Label10.Text = "Série Nota Fiscal"
        '
        'lbl_SerieNF
        '
        Me.lbl_SerieNF.AutoSize = True
        Me.lbl_SerieNF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SerieNF.Location = New System.Drawing.Point(255, 7)
        Me.lbl_SerieNF.Name = "lbl_SerieNF"
        Me.lbl_SerieNF.Size = New System.Drawing.Size(114, 13)
        Me.lbl_SerieNF.TabIndex = 13
        Me.lbl_SerieNF.Text = "SERIE NOTA FISCAL"
        '
        'btn_SerieNF
        '
        Me.btn_SerieNF.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SerieNF.Location = New System.Drawing.Point(227, 2)
        Me.btn_SerieNF.Name = "btn_SerieNF"
        Me.btn_SerieNF.Size = New System.Drawing.Size(25, 23)
        Me.btn_SerieNF.TabIndex = 12
        Me.btn_SerieNF.TabStop = False
        Me.btn_SerieNF.Text = "..."
        Me.btn_SerieNF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SerieNF.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ed_Status)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.lbl_Status)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 94)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1117, 24)
        Me.Panel3.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label54)
        Me.Panel2.Controls.Add(Me.ed_Filial)
        Me.Panel2.Controls.Add(Me.lbl_Filial)
        Me.Panel2.Controls.Add(Me.btn_Filial)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 70)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1117, 24)
        Me.Panel2.TabIndex = 3
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(115, 6)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(32, 13)
        Me.Label54.TabIndex = 244
        Me.Label54.Text = "Filial"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label55)
        Me.Panel1.Controls.Add(Me.txt_Cliente)
        Me.Panel1.Controls.Add(Me.lbl_Cliente)
        Me.Panel1.Controls.Add(Me.btn_Cliente)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1117, 24)
        Me.Panel1.TabIndex = 2
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(101, 6)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(46, 13)
        Me.Label55.TabIndex = 239
        Me.Label55.Text = "Cliente"
        '
        'lay_Produto
        '
        Me.lay_Produto.Controls.Add(Me.txt_Codigo)
        Me.lay_Produto.Controls.Add(Me.Label1)
        Me.lay_Produto.Controls.Add(Me.lbl_Cod)
        Me.lay_Produto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Produto.Location = New System.Drawing.Point(0, 22)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Size = New System.Drawing.Size(1117, 24)
        Me.lay_Produto.TabIndex = 1
        '
        'txt_Codigo
        '
        Me.txt_Codigo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo.Location = New System.Drawing.Point(167, 3)
        Me.txt_Codigo.MaxLength = 9
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Codigo.TabIndex = 1
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(227, 7)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 2
        Me.lbl_Cod.Text = "00000"
        Me.lbl_Cod.Visible = False
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt, Me.lab_UsuarioAutorizou_Credito, Me.ed_UsuarioAutorizou_Credito, Me.lbl_UsuarioAutorizou_Credito})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1117, 22)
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
        'lab_UsuarioAutorizou_Credito
        '
        Me.lab_UsuarioAutorizou_Credito.Name = "lab_UsuarioAutorizou_Credito"
        Me.lab_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(110, 17)
        Me.lab_UsuarioAutorizou_Credito.Text = " Crédito Autorizado"
        '
        'ed_UsuarioAutorizou_Credito
        '
        Me.ed_UsuarioAutorizou_Credito.Name = "ed_UsuarioAutorizou_Credito"
        Me.ed_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(31, 17)
        Me.ed_UsuarioAutorizou_Credito.Text = " por "
        '
        'lbl_UsuarioAutorizou_Credito
        '
        Me.lbl_UsuarioAutorizou_Credito.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAutorizou_Credito.Name = "lbl_UsuarioAutorizou_Credito"
        Me.lbl_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(154, 17)
        Me.lbl_UsuarioAutorizou_Credito.Text = "Usuário Autorizou Crédito "
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(773, 31)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(341, 19)
        Me.Label56.TabIndex = 139
        Me.Label56.Text = "MENU FISCAL INACESSÍVEL NESTA TELA"
        '
        'frm_Notas_Faturamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1134, 784)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Notas_Faturamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Nota Fiscal de Venda "
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        Me.pnl_TabelaContabil.ResumeLayout(False)
        Me.pnl_TabelaContabil.PerformLayout()
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.Panel40.ResumeLayout(False)
        Me.Panel40.PerformLayout()
        Me.Panel39.ResumeLayout(False)
        Me.Panel39.PerformLayout()
        Me.Panel38.ResumeLayout(False)
        Me.Panel38.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.pnl_Desconto.ResumeLayout(False)
        Me.pnl_Desconto.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Pnl_Destino_Operacao.ResumeLayout(False)
        Me.Pnl_Destino_Operacao.PerformLayout()
        Me.pnl_Ind_Pres.ResumeLayout(False)
        Me.pnl_Ind_Pres.PerformLayout()
        Me.pnl_Tabela_Preco.ResumeLayout(False)
        Me.pnl_Tabela_Preco.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel_Moeda.ResumeLayout(False)
        Me.Panel_Moeda.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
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
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.lay_Produto.ResumeLayout(False)
        Me.lay_Produto.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
