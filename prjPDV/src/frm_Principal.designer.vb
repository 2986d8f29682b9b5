Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Principal))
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
        Me.lbl_Menu_Fiscal = New System.Windows.Forms.Label()
        Me.sta_Menu = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Logoff = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Versao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Periodo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_UF = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_PDV = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Versao_NFE = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Empresa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Parcelas_PDV = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sta_Menu_Adicional = New System.Windows.Forms.StatusStrip()
        Me.st_Serie = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Caixa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Cod_Empresa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Cod_Filial = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Ultimo_Cupom = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_Itens_Cupom = New System.Windows.Forms.ToolStripStatusLabel()
        Me.st_NrDocumeto = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lab_VlSubTotal_Venda = New System.Windows.Forms.Label()
        Me.lbl_VlSubTotal_Venda = New System.Windows.Forms.Label()
        Me.rhtCupom = New System.Windows.Forms.RichTextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lbl_Codigo_Pesquisa = New System.Windows.Forms.Label()
        Me.txt_Codigo_Barra = New System.Windows.Forms.TextBox()
        Me.lbl_Troco = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.timErros = New System.Windows.Forms.Timer(Me.components)
        Me.mnu_Fiscal = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.cr_MenuFiscal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Fiscal_LeituraX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_LMF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ARQUIVO_LMF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ArqMFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Arq_AC_1704 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_IdentificacaoPAF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_TabIndiceTecnicoProducao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Parametro_Configuracao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Registros_PAFECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Registros_PafNfceSc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Registros_Meios_Pagamento_PAFNFCe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_EspelhoMFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Envio_FISCO_ESTOQUE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.cr_DemaisFuncoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Cadastros = New System.Windows.Forms.ToolStripMenuItem()
        Me.SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_Clientes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_NFe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_NFe_Outras = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Cadastros_Pre_Venda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_Orcamentos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_DAV_OS = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Cadastros_WebServices_Estoque_RZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Cadastros_PAF_ECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_DefinirNomeAplicacaoECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Formas_Pagamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Horario_Verao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ObterDadosUltimaRZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_RetornaModeloMarcaECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ObterNumeroFabricacaoECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ProgramarAliquotaDeICMS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ArredondamentoTruncamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ProgramaArredondamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ProgramaTruncamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ProgramarFormaDePagamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_ProgramarRelatorioGerencial = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Data_Ultimo_Movimento_RZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_StatusDaImpressora = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Verifica_Horario_Verao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_VerificaReducaoZPendente = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_IniciarVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_AlterarQuantidade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_CancelarItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_FecharVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_CancelarCupom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_AdministracaoTEF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Suprimento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Sangria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_AbrirCaixa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_FecharCaixa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_TipoDeCodigoProduto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Fiscal_PreVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Desconto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_PesquisaAuxiliar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_PreVendasPendentes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Acrescimos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_AbrirDAV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_AbrirDAVOS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbriarCaixa = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Outras_Funcoes_Acrescimo_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Configurar_Balanca = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Desconto_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Configurar_Modelo_Balanca = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_FechamentoCaixa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_AbrirGaveta = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_ConfigurarIndicadorPresenca = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Cancela_Acréscimo_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Item = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Total = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Cancela_Acrescimo_Total = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Outras_Funcoes_Cancela_Fechamento_Cupom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Outras_Funcoes_NotaFiscalPaulista = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Relatorio_Operador = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_ComunicacaoECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Outras_Funcoes_Configurar_Grid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Outras_Funcoes_Leitura_Memoria_Total = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnGerarXMLPafECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_TEF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_TEF_Pagamento_Avulso = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_TEF_Adiantamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_TEF_CancelamentoCNC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Financeiro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Financeiro_BaixaDeTitulos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe_Gerenciar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe_Inutilizar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe_Certificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe_Configuracoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCentralCertificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SAT_CFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Cadastro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Consultas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Consulta_Status = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SAT_ConsultaLOG = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Separador_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnu_Ativar_Software_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Atualiza_Software_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Bloquear_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Desbloquear_SAT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Gerenciar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SAT_CFe_Certificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SATCFe_Configuracoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_ConfiguracaoInterfaceRedeSATCFe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SAT_TrocaCodigoAtivacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_SAT_Gerenciar_XML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.AtivaçãoDoEquipamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConsultaStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGerenciarMFE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCadastroPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportarArquivosXml = New System.Windows.Forms.ToolStripMenuItem()
        Me.GerenciamentoBlocoXToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogReduçaoZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogEstoqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ReducaoZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_MovRedZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ImprimirCarne = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ImprimirTrocaMercadoria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Fiscal_ImprimirComprovanteEntrega = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecarregarVendaCancelada = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnl_Dados_Produto = New System.Windows.Forms.Panel()
        Me.txt_VlUnitario = New System.Windows.Forms.TextBox()
        Me.pb_Importacao = New System.Windows.Forms.ProgressBar()
        Me.lbl_VlSubTotal_Produto = New System.Windows.Forms.Label()
        Me.pnl_Cabecalho = New System.Windows.Forms.Panel()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.pnl_Logo_Mivorio = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pb_Logo = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pb_Empresa = New System.Windows.Forms.PictureBox()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.pnl_Pagamento = New System.Windows.Forms.Panel()
        Me.lblJuroComposto = New System.Windows.Forms.Label()
        Me.txtValorJuroComposto = New System.Windows.Forms.TextBox()
        Me.pnlNFPafSC = New System.Windows.Forms.Panel()
        Me.txtSerieNota = New System.Windows.Forms.TextBox()
        Me.cbxGerarNFPafSC = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtNumeroDocumento = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btn_Forma_Pagamento_Parcelas = New System.Windows.Forms.Button()
        Me.lbl_Convenio = New System.Windows.Forms.Label()
        Me.lbl_Pessoa_Compradora = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lab_Cliente = New System.Windows.Forms.Label()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.lab_Vendedor = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lab_FormaPagamento = New System.Windows.Forms.Label()
        Me.txt_VlPagar = New System.Windows.Forms.TextBox()
        Me.cmb_FormaPagamento = New System.Windows.Forms.ComboBox()
        Me.pnlNFPafSCAuxiliar = New System.Windows.Forms.Panel()
        Me.txtSerieNotaAuxiliar = New System.Windows.Forms.TextBox()
        Me.cbxGerarNFPafSCAuxiliar = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNumeroDocumentoAuxiliar = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblSucessoTransmissao = New System.Windows.Forms.Label()
        Me.lab_VlTotal_Venda = New System.Windows.Forms.Label()
        Me.lbl_VlTotal_Venda = New System.Windows.Forms.Label()
        Me.lbl_ECF_Somente_Consulta = New System.Windows.Forms.Label()
        Me.pnl_Imagem_Produto = New System.Windows.Forms.Panel()
        Me.pb_Produto = New System.Windows.Forms.PictureBox()
        Me.dgv_Produtos = New System.Windows.Forms.DataGridView()
        Me.CD_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CD_CODBARRA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_MATERIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UNIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_SITTRIBUTARIA_ECF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AL_ICMS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_QUANTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_UNITARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_DESCONTO_RATEADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ACRESCIMO_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_ACRESCIMO_RATEADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VL_TOTAL_ITEM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_CANCELADO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_PROMOCAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tim_Balcanca = New System.Windows.Forms.Timer(Me.components)
        Me.img_Menus = New System.Windows.Forms.ImageList(Me.components)
        Me.tim_LeitorBalanca = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.pnl_Descricao_Produto = New System.Windows.Forms.Panel()
        Me.lbl_Cancelar_Cupom = New System.Windows.Forms.Label()
        Me.lbl_Fechar_Venda = New System.Windows.Forms.Label()
        Me.lbl_Cancela_Item = New System.Windows.Forms.Label()
        Me.lbl_Altera_Quantidade = New System.Windows.Forms.Label()
        Me.pnl_Funcoes = New System.Windows.Forms.Panel()
        Me.mnu_Programar_ECF_Flags_ECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programar_ECF_Flags_Estado_ECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.img_Registro_Bloqueado = New System.Windows.Forms.ImageList(Me.components)
        Me.sta_Menu.SuspendLayout()
        Me.sta_Menu_Adicional.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnu_Fiscal.SuspendLayout()
        Me.pnl_Dados_Produto.SuspendLayout()
        Me.pnl_Cabecalho.SuspendLayout()
        Me.pnl_Logo_Mivorio.SuspendLayout()
        CType(Me.pb_Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_Empresa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Principal.SuspendLayout()
        Me.pnl_Pagamento.SuspendLayout()
        Me.pnlNFPafSC.SuspendLayout()
        Me.pnlNFPafSCAuxiliar.SuspendLayout()
        Me.pnl_Imagem_Produto.SuspendLayout()
        CType(Me.pb_Produto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Produtos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Descricao_Produto.SuspendLayout()
        Me.pnl_Funcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Menu_Fiscal
        '
        Me.lbl_Menu_Fiscal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_Menu_Fiscal.AutoSize = True
        Me.lbl_Menu_Fiscal.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Menu_Fiscal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Menu_Fiscal.Location = New System.Drawing.Point(20, 550)
        Me.lbl_Menu_Fiscal.Name = "lbl_Menu_Fiscal"
        Me.lbl_Menu_Fiscal.Size = New System.Drawing.Size(192, 17)
        Me.lbl_Menu_Fiscal.TabIndex = 57
        Me.lbl_Menu_Fiscal.Text = "[ CTRL + F12 - MENU FISCAL ]"
        '
        'sta_Menu
        '
        Me.sta_Menu.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.sta_Menu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.sta_Menu.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sta_Menu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.sta_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status, Me.st_Usuario, Me.st_Logoff, Me.st_Versao, Me.st_Periodo, Me.st_UF, Me.st_PDV, Me.st_Versao_NFE, Me.st_Empresa, Me.st_Parcelas_PDV})
        Me.sta_Menu.Location = New System.Drawing.Point(0, 693)
        Me.sta_Menu.Name = "sta_Menu"
        Me.sta_Menu.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sta_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.sta_Menu.Size = New System.Drawing.Size(1188, 30)
        Me.sta_Menu.TabIndex = 12
        Me.sta_Menu.Text = "StatusStrip"
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Status.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Status.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.st_Status.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(350, 25)
        Me.st_Status.Text = "Status"
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Usuario
        '
        Me.st_Usuario.AutoSize = False
        Me.st_Usuario.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Usuario.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Usuario.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Usuario.Name = "st_Usuario"
        Me.st_Usuario.Size = New System.Drawing.Size(150, 25)
        Me.st_Usuario.Text = "Usuário"
        Me.st_Usuario.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Logoff
        '
        Me.st_Logoff.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Logoff.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Logoff.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Logoff.Image = CType(resources.GetObject("st_Logoff.Image"), System.Drawing.Image)
        Me.st_Logoff.Name = "st_Logoff"
        Me.st_Logoff.Size = New System.Drawing.Size(74, 25)
        Me.st_Logoff.Text = "LOGOFF"
        '
        'st_Versao
        '
        Me.st_Versao.AutoSize = False
        Me.st_Versao.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Versao.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Versao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Versao.Name = "st_Versao"
        Me.st_Versao.Size = New System.Drawing.Size(150, 25)
        Me.st_Versao.Text = "Versão"
        Me.st_Versao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Periodo
        '
        Me.st_Periodo.AutoSize = False
        Me.st_Periodo.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Periodo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Periodo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Periodo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.st_Periodo.Name = "st_Periodo"
        Me.st_Periodo.Size = New System.Drawing.Size(150, 25)
        Me.st_Periodo.Text = "Periodo"
        '
        'st_UF
        '
        Me.st_UF.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_UF.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_UF.Name = "st_UF"
        Me.st_UF.Size = New System.Drawing.Size(24, 25)
        Me.st_UF.Text = "SC"
        '
        'st_PDV
        '
        Me.st_PDV.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_PDV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_PDV.Name = "st_PDV"
        Me.st_PDV.Size = New System.Drawing.Size(17, 25)
        Me.st_PDV.Text = "0"
        '
        'st_Versao_NFE
        '
        Me.st_Versao_NFE.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Versao_NFE.Name = "st_Versao_NFE"
        Me.st_Versao_NFE.Size = New System.Drawing.Size(32, 25)
        Me.st_Versao_NFE.Text = "4.00"
        Me.st_Versao_NFE.Visible = False
        '
        'st_Empresa
        '
        Me.st_Empresa.Name = "st_Empresa"
        Me.st_Empresa.Size = New System.Drawing.Size(64, 25)
        Me.st_Empresa.Text = "st_Empresa"
        Me.st_Empresa.Visible = False
        '
        'st_Parcelas_PDV
        '
        Me.st_Parcelas_PDV.Name = "st_Parcelas_PDV"
        Me.st_Parcelas_PDV.Size = New System.Drawing.Size(13, 25)
        Me.st_Parcelas_PDV.Text = "0"
        Me.st_Parcelas_PDV.Visible = False
        '
        'sta_Menu_Adicional
        '
        Me.sta_Menu_Adicional.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.sta_Menu_Adicional.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.sta_Menu_Adicional.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sta_Menu_Adicional.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.sta_Menu_Adicional.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Serie, Me.st_Caixa, Me.st_Cod_Empresa, Me.st_Cod_Filial, Me.st_Ultimo_Cupom, Me.st_Itens_Cupom, Me.st_NrDocumeto})
        Me.sta_Menu_Adicional.Location = New System.Drawing.Point(0, 668)
        Me.sta_Menu_Adicional.Name = "sta_Menu_Adicional"
        Me.sta_Menu_Adicional.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sta_Menu_Adicional.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.sta_Menu_Adicional.Size = New System.Drawing.Size(1188, 25)
        Me.sta_Menu_Adicional.TabIndex = 11
        '
        'st_Serie
        '
        Me.st_Serie.AutoSize = False
        Me.st_Serie.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Serie.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Serie.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.st_Serie.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Serie.Name = "st_Serie"
        Me.st_Serie.Size = New System.Drawing.Size(350, 20)
        Me.st_Serie.Text = "Série ECF: "
        Me.st_Serie.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Caixa
        '
        Me.st_Caixa.AutoSize = False
        Me.st_Caixa.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Caixa.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Caixa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Caixa.Name = "st_Caixa"
        Me.st_Caixa.Size = New System.Drawing.Size(150, 20)
        Me.st_Caixa.Text = "Caixa: "
        Me.st_Caixa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Cod_Empresa
        '
        Me.st_Cod_Empresa.AutoSize = False
        Me.st_Cod_Empresa.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Cod_Empresa.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Cod_Empresa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Cod_Empresa.Name = "st_Cod_Empresa"
        Me.st_Cod_Empresa.Size = New System.Drawing.Size(74, 20)
        Me.st_Cod_Empresa.Text = "Empresa: "
        Me.st_Cod_Empresa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Cod_Filial
        '
        Me.st_Cod_Filial.AutoSize = False
        Me.st_Cod_Filial.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Cod_Filial.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Cod_Filial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Cod_Filial.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.st_Cod_Filial.Name = "st_Cod_Filial"
        Me.st_Cod_Filial.Size = New System.Drawing.Size(150, 20)
        Me.st_Cod_Filial.Text = "Filial: "
        Me.st_Cod_Filial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Ultimo_Cupom
        '
        Me.st_Ultimo_Cupom.AutoSize = False
        Me.st_Ultimo_Cupom.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Ultimo_Cupom.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Ultimo_Cupom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Ultimo_Cupom.Name = "st_Ultimo_Cupom"
        Me.st_Ultimo_Cupom.Size = New System.Drawing.Size(150, 20)
        Me.st_Ultimo_Cupom.Text = "Últ. Cupom: "
        Me.st_Ultimo_Cupom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_Itens_Cupom
        '
        Me.st_Itens_Cupom.AutoSize = False
        Me.st_Itens_Cupom.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.st_Itens_Cupom.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Itens_Cupom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_Itens_Cupom.Name = "st_Itens_Cupom"
        Me.st_Itens_Cupom.Size = New System.Drawing.Size(60, 20)
        Me.st_Itens_Cupom.Text = "Itens: "
        Me.st_Itens_Cupom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'st_NrDocumeto
        '
        Me.st_NrDocumeto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.st_NrDocumeto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.st_NrDocumeto.Name = "st_NrDocumeto"
        Me.st_NrDocumeto.Size = New System.Drawing.Size(72, 20)
        Me.st_NrDocumeto.Text = "Doc.: 000000"
        Me.st_NrDocumeto.Visible = False
        '
        'lab_VlSubTotal_Venda
        '
        Me.lab_VlSubTotal_Venda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lab_VlSubTotal_Venda.BackColor = System.Drawing.Color.Transparent
        Me.lab_VlSubTotal_Venda.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlSubTotal_Venda.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lab_VlSubTotal_Venda.Location = New System.Drawing.Point(541, 412)
        Me.lab_VlSubTotal_Venda.Name = "lab_VlSubTotal_Venda"
        Me.lab_VlSubTotal_Venda.Size = New System.Drawing.Size(229, 57)
        Me.lab_VlSubTotal_Venda.TabIndex = 53
        Me.lab_VlSubTotal_Venda.Text = "SUB-TOTAL "
        Me.lab_VlSubTotal_Venda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_VlSubTotal_Venda
        '
        Me.lbl_VlSubTotal_Venda.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlSubTotal_Venda.BackColor = System.Drawing.Color.Transparent
        Me.lbl_VlSubTotal_Venda.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlSubTotal_Venda.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lbl_VlSubTotal_Venda.Location = New System.Drawing.Point(788, 413)
        Me.lbl_VlSubTotal_Venda.Name = "lbl_VlSubTotal_Venda"
        Me.lbl_VlSubTotal_Venda.Size = New System.Drawing.Size(385, 42)
        Me.lbl_VlSubTotal_Venda.TabIndex = 52
        Me.lbl_VlSubTotal_Venda.Text = "0,00"
        Me.lbl_VlSubTotal_Venda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rhtCupom
        '
        Me.rhtCupom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rhtCupom.BackColor = System.Drawing.SystemColors.Window
        Me.rhtCupom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rhtCupom.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rhtCupom.Location = New System.Drawing.Point(381, 67)
        Me.rhtCupom.Name = "rhtCupom"
        Me.rhtCupom.ReadOnly = True
        Me.rhtCupom.Size = New System.Drawing.Size(788, 339)
        Me.rhtCupom.TabIndex = 24
        Me.rhtCupom.Text = ""
        Me.rhtCupom.WordWrap = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(9, 193)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(111, 21)
        Me.Label20.TabIndex = 48
        Me.Label20.Text = "PREÇO TOTAL"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(9, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(141, 21)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "PREÇO UNITÁRIO"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(9, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 21)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "QUANTIDADE"
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrQuantidade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(9, 95)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(225, 33)
        Me.txt_NrQuantidade.TabIndex = 1
        Me.txt_NrQuantidade.Text = "1,00"
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Codigo_Pesquisa
        '
        Me.lbl_Codigo_Pesquisa.AutoSize = True
        Me.lbl_Codigo_Pesquisa.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Codigo_Pesquisa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lbl_Codigo_Pesquisa.Location = New System.Drawing.Point(9, 5)
        Me.lbl_Codigo_Pesquisa.Name = "lbl_Codigo_Pesquisa"
        Me.lbl_Codigo_Pesquisa.Size = New System.Drawing.Size(162, 21)
        Me.lbl_Codigo_Pesquisa.TabIndex = 35
        Me.lbl_Codigo_Pesquisa.Text = "CÓDIGO DE BARRAS"
        '
        'txt_Codigo_Barra
        '
        Me.txt_Codigo_Barra.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Codigo_Barra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Codigo_Barra.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo_Barra.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_Codigo_Barra.Location = New System.Drawing.Point(9, 32)
        Me.txt_Codigo_Barra.Name = "txt_Codigo_Barra"
        Me.txt_Codigo_Barra.Size = New System.Drawing.Size(225, 33)
        Me.txt_Codigo_Barra.TabIndex = 0
        Me.txt_Codigo_Barra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Troco
        '
        Me.lbl_Troco.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Troco.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Troco.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Troco.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Troco.Location = New System.Drawing.Point(789, 494)
        Me.lbl_Troco.Name = "lbl_Troco"
        Me.lbl_Troco.Size = New System.Drawing.Size(384, 40)
        Me.lbl_Troco.TabIndex = 55
        Me.lbl_Troco.Text = "0,00"
        Me.lbl_Troco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_Troco.Visible = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'timErros
        '
        Me.timErros.Interval = 10
        '
        'mnu_Fiscal
        '
        Me.mnu_Fiscal.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnu_Fiscal.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnu_Fiscal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator9, Me.cr_MenuFiscal, Me.ToolStripSeparator8, Me.mnu_Fiscal_LeituraX, Me.mnu_Fiscal_LMF, Me.mnu_Fiscal_ARQUIVO_LMF, Me.mnu_Fiscal_ArqMFD, Me.mnu_Fiscal_Arq_AC_1704, Me.mnu_Fiscal_IdentificacaoPAF, Me.mnu_Fiscal_TabIndiceTecnicoProducao, Me.mnu_Fiscal_Parametro_Configuracao, Me.mnu_Fiscal_Registros_PAFECF, Me.mnu_Fiscal_Registros_PafNfceSc, Me.mnu_Registros_Meios_Pagamento_PAFNFCe, Me.mnu_Fiscal_EspelhoMFD, Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ, Me.mnu_Fiscal_Envio_FISCO_ESTOQUE, Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ, Me.ToolStripSeparator6, Me.cr_DemaisFuncoes, Me.ToolStripSeparator7, Me.mnu_Cadastros, Me.mnu_Programar_ECF, Me.mnu_Outras_Funcoes, Me.mnu_Fiscal_TEF, Me.mnu_Financeiro, Me.mnu_Fiscal_NFCe, Me.mnu_Fiscal_SAT_CFE, Me.mnuMFE, Me.GerenciamentoBlocoXToolStripMenuItem, Me.mnu_Fiscal_ReducaoZ, Me.mnu_Fiscal_MovRedZ, Me.mnu_Fiscal_ImprimirCarne, Me.mnu_Fiscal_ImprimirTrocaMercadoria, Me.mnu_Fiscal_ImprimirComprovanteEntrega})
        Me.mnu_Fiscal.Name = "mnu_Fiscal"
        Me.mnu_Fiscal.Size = New System.Drawing.Size(420, 710)
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(416, 6)
        '
        'cr_MenuFiscal
        '
        Me.cr_MenuFiscal.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cr_MenuFiscal.Name = "cr_MenuFiscal"
        Me.cr_MenuFiscal.Size = New System.Drawing.Size(419, 22)
        Me.cr_MenuFiscal.Text = "MENU FISCAL"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(416, 6)
        '
        'mnu_Fiscal_LeituraX
        '
        Me.mnu_Fiscal_LeituraX.Name = "mnu_Fiscal_LeituraX"
        Me.mnu_Fiscal_LeituraX.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_LeituraX.Text = "LX"
        '
        'mnu_Fiscal_LMF
        '
        Me.mnu_Fiscal_LMF.Name = "mnu_Fiscal_LMF"
        Me.mnu_Fiscal_LMF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_LMF.Text = "LMF"
        '
        'mnu_Fiscal_ARQUIVO_LMF
        '
        Me.mnu_Fiscal_ARQUIVO_LMF.Name = "mnu_Fiscal_ARQUIVO_LMF"
        Me.mnu_Fiscal_ARQUIVO_LMF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ARQUIVO_LMF.Text = "Arq. MF"
        '
        'mnu_Fiscal_ArqMFD
        '
        Me.mnu_Fiscal_ArqMFD.Name = "mnu_Fiscal_ArqMFD"
        Me.mnu_Fiscal_ArqMFD.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ArqMFD.Text = "Arq. MFD"
        '
        'mnu_Fiscal_Arq_AC_1704
        '
        Me.mnu_Fiscal_Arq_AC_1704.Name = "mnu_Fiscal_Arq_AC_1704"
        Me.mnu_Fiscal_Arq_AC_1704.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Arq_AC_1704.Text = "Arq. AC 17/04"
        '
        'mnu_Fiscal_IdentificacaoPAF
        '
        Me.mnu_Fiscal_IdentificacaoPAF.Name = "mnu_Fiscal_IdentificacaoPAF"
        Me.mnu_Fiscal_IdentificacaoPAF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_IdentificacaoPAF.Text = "Identificação do PAF-ECF"
        '
        'mnu_Fiscal_TabIndiceTecnicoProducao
        '
        Me.mnu_Fiscal_TabIndiceTecnicoProducao.Name = "mnu_Fiscal_TabIndiceTecnicoProducao"
        Me.mnu_Fiscal_TabIndiceTecnicoProducao.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_TabIndiceTecnicoProducao.Text = "Tab. Índice Técnico Produção"
        '
        'mnu_Fiscal_Parametro_Configuracao
        '
        Me.mnu_Fiscal_Parametro_Configuracao.Name = "mnu_Fiscal_Parametro_Configuracao"
        Me.mnu_Fiscal_Parametro_Configuracao.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Parametro_Configuracao.Text = "Parâmetros de Configuração"
        '
        'mnu_Fiscal_Registros_PAFECF
        '
        Me.mnu_Fiscal_Registros_PAFECF.Name = "mnu_Fiscal_Registros_PAFECF"
        Me.mnu_Fiscal_Registros_PAFECF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Registros_PAFECF.Text = "Registros do PAF-ECF"
        '
        'mnu_Fiscal_Registros_PafNfceSc
        '
        Me.mnu_Fiscal_Registros_PafNfceSc.Name = "mnu_Fiscal_Registros_PafNfceSc"
        Me.mnu_Fiscal_Registros_PafNfceSc.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Registros_PafNfceSc.Text = "Registros DAV PAF-NFCe 2.00"
        '
        'mnu_Registros_Meios_Pagamento_PAFNFCe
        '
        Me.mnu_Registros_Meios_Pagamento_PAFNFCe.Name = "mnu_Registros_Meios_Pagamento_PAFNFCe"
        Me.mnu_Registros_Meios_Pagamento_PAFNFCe.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Registros_Meios_Pagamento_PAFNFCe.Text = "Registros de Meios de Pagamento PAF-NFCe"
        Me.mnu_Registros_Meios_Pagamento_PAFNFCe.Visible = False
        '
        'mnu_Fiscal_EspelhoMFD
        '
        Me.mnu_Fiscal_EspelhoMFD.Name = "mnu_Fiscal_EspelhoMFD"
        Me.mnu_Fiscal_EspelhoMFD.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_EspelhoMFD.Text = "Espelho MFD"
        '
        'mnu_Fiscal_Envio_FISCO_REDUCAOZ
        '
        Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ.Name = "mnu_Fiscal_Envio_FISCO_REDUCAOZ"
        Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Envio_FISCO_REDUCAOZ.Text = "Envio ao FISCO-REDUÇÃO Z"
        '
        'mnu_Fiscal_Envio_FISCO_ESTOQUE
        '
        Me.mnu_Fiscal_Envio_FISCO_ESTOQUE.Name = "mnu_Fiscal_Envio_FISCO_ESTOQUE"
        Me.mnu_Fiscal_Envio_FISCO_ESTOQUE.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Envio_FISCO_ESTOQUE.Text = "Envio ao FISCO-ESTOQUE"
        '
        'mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ
        '
        Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Name = "mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ"
        Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_Vendas_Identificadas_CPF_CNPJ.Text = "Vendas Identificadas pelo CPF/CNPJ"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(416, 6)
        '
        'cr_DemaisFuncoes
        '
        Me.cr_DemaisFuncoes.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cr_DemaisFuncoes.Name = "cr_DemaisFuncoes"
        Me.cr_DemaisFuncoes.Size = New System.Drawing.Size(419, 22)
        Me.cr_DemaisFuncoes.Text = "DEMAIS FUNÇÕES"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(416, 6)
        '
        'mnu_Cadastros
        '
        Me.mnu_Cadastros.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem, Me.mnu_Cadastros_Clientes, Me.mnu_Cadastros_NFe, Me.mnu_Cadastros_NFe_Outras, Me.ToolStripMenuItem1, Me.mnu_Cadastros_Pre_Venda, Me.mnu_Cadastros_Orcamentos, Me.mnu_Cadastros_DAV_OS, Me.ToolStripSeparator5, Me.mnu_Cadastros_WebServices_Estoque_RZ, Me.mnu_Cadastros_PAF_ECF})
        Me.mnu_Cadastros.Name = "mnu_Cadastros"
        Me.mnu_Cadastros.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Cadastros.Text = "Cadastros"
        '
        'SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem
        '
        Me.SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem.Name = "SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem"
        Me.SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem.Size = New System.Drawing.Size(390, 22)
        Me.SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem.Text = "SHIFT + I - Identificar Cupom(CPF/CNPJ/IdEstrangeiro)"
        '
        'mnu_Cadastros_Clientes
        '
        Me.mnu_Cadastros_Clientes.Name = "mnu_Cadastros_Clientes"
        Me.mnu_Cadastros_Clientes.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_Clientes.Text = "SHIFT + F7 - Clientes"
        '
        'mnu_Cadastros_NFe
        '
        Me.mnu_Cadastros_NFe.Name = "mnu_Cadastros_NFe"
        Me.mnu_Cadastros_NFe.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_NFe.Text = "SHIFT + F2 - Emissão de NF-e"
        '
        'mnu_Cadastros_NFe_Outras
        '
        Me.mnu_Cadastros_NFe_Outras.Name = "mnu_Cadastros_NFe_Outras"
        Me.mnu_Cadastros_NFe_Outras.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_NFe_Outras.Text = "SHIFT + F3 - Emissão de Outras NF-e"
        Me.mnu_Cadastros_NFe_Outras.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(387, 6)
        '
        'mnu_Cadastros_Pre_Venda
        '
        Me.mnu_Cadastros_Pre_Venda.Name = "mnu_Cadastros_Pre_Venda"
        Me.mnu_Cadastros_Pre_Venda.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_Pre_Venda.Text = "SHIFT + F4 - Pré-Venda"
        '
        'mnu_Cadastros_Orcamentos
        '
        Me.mnu_Cadastros_Orcamentos.Name = "mnu_Cadastros_Orcamentos"
        Me.mnu_Cadastros_Orcamentos.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_Orcamentos.Text = "SHIFT + F5 - Orçamentos - DAV"
        '
        'mnu_Cadastros_DAV_OS
        '
        Me.mnu_Cadastros_DAV_OS.Name = "mnu_Cadastros_DAV_OS"
        Me.mnu_Cadastros_DAV_OS.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_DAV_OS.Text = "SHIFT + F6 - Ordem de Serviço - DAV-OS"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(387, 6)
        '
        'mnu_Cadastros_WebServices_Estoque_RZ
        '
        Me.mnu_Cadastros_WebServices_Estoque_RZ.Name = "mnu_Cadastros_WebServices_Estoque_RZ"
        Me.mnu_Cadastros_WebServices_Estoque_RZ.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_WebServices_Estoque_RZ.Text = "Configurações Envio Estoque/RZ"
        '
        'mnu_Cadastros_PAF_ECF
        '
        Me.mnu_Cadastros_PAF_ECF.Name = "mnu_Cadastros_PAF_ECF"
        Me.mnu_Cadastros_PAF_ECF.Size = New System.Drawing.Size(390, 22)
        Me.mnu_Cadastros_PAF_ECF.Text = "Cadastro PAF-ECF"
        '
        'mnu_Programar_ECF
        '
        Me.mnu_Programar_ECF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Programar_ECF_DefinirNomeAplicacaoECF, Me.mnu_Programar_ECF_Formas_Pagamento, Me.mnu_Programar_ECF_Horario_Verao, Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora, Me.mnu_Programar_ECF_ObterDadosUltimaRZ, Me.mnu_Programar_ECF_RetornaModeloMarcaECF, Me.mnu_Programar_ECF_ObterNumeroFabricacaoECF, Me.mnu_Programar_ECF_ProgramarAliquotaDeICMS, Me.mnu_Programar_ECF_ArredondamentoTruncamento, Me.mnu_Programar_ECF_ProgramarFormaDePagamento, Me.mnu_Programar_ECF_ProgramarRelatorioGerencial, Me.mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal, Me.mnu_Programar_ECF_Data_Ultimo_Movimento_RZ, Me.mnu_Programar_ECF_StatusDaImpressora, Me.mnu_Programar_ECF_Verifica_Horario_Verao, Me.mnu_Programar_ECF_VerificaReducaoZPendente})
        Me.mnu_Programar_ECF.Name = "mnu_Programar_ECF"
        Me.mnu_Programar_ECF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Programar_ECF.Text = "Programar ECF"
        '
        'mnu_Programar_ECF_DefinirNomeAplicacaoECF
        '
        Me.mnu_Programar_ECF_DefinirNomeAplicacaoECF.Name = "mnu_Programar_ECF_DefinirNomeAplicacaoECF"
        Me.mnu_Programar_ECF_DefinirNomeAplicacaoECF.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_DefinirNomeAplicacaoECF.Text = "Definir Nome Aplicação no ECF"
        '
        'mnu_Programar_ECF_Formas_Pagamento
        '
        Me.mnu_Programar_ECF_Formas_Pagamento.Name = "mnu_Programar_ECF_Formas_Pagamento"
        Me.mnu_Programar_ECF_Formas_Pagamento.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_Formas_Pagamento.Text = "Formas Pagamento do ECF"
        '
        'mnu_Programar_ECF_Horario_Verao
        '
        Me.mnu_Programar_ECF_Horario_Verao.Name = "mnu_Programar_ECF_Horario_Verao"
        Me.mnu_Programar_ECF_Horario_Verao.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_Horario_Verao.Text = "Habilita/Desabilita Horário De Verão"
        '
        'mnu_Programar_ECF_ImprimeConfiguracaoImpressora
        '
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Enabled = False
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Name = "mnu_Programar_ECF_ImprimeConfiguracaoImpressora"
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Text = "Imprime Configuração Impressora"
        Me.mnu_Programar_ECF_ImprimeConfiguracaoImpressora.Visible = False
        '
        'mnu_Programar_ECF_ObterDadosUltimaRZ
        '
        Me.mnu_Programar_ECF_ObterDadosUltimaRZ.Name = "mnu_Programar_ECF_ObterDadosUltimaRZ"
        Me.mnu_Programar_ECF_ObterDadosUltimaRZ.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ObterDadosUltimaRZ.Text = "Obter Dados Última RZ"
        '
        'mnu_Programar_ECF_RetornaModeloMarcaECF
        '
        Me.mnu_Programar_ECF_RetornaModeloMarcaECF.Name = "mnu_Programar_ECF_RetornaModeloMarcaECF"
        Me.mnu_Programar_ECF_RetornaModeloMarcaECF.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_RetornaModeloMarcaECF.Text = "Obter Marca/Modelo ECF"
        '
        'mnu_Programar_ECF_ObterNumeroFabricacaoECF
        '
        Me.mnu_Programar_ECF_ObterNumeroFabricacaoECF.Name = "mnu_Programar_ECF_ObterNumeroFabricacaoECF"
        Me.mnu_Programar_ECF_ObterNumeroFabricacaoECF.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ObterNumeroFabricacaoECF.Text = "Obter Número Fabricação ECF"
        '
        'mnu_Programar_ECF_ProgramarAliquotaDeICMS
        '
        Me.mnu_Programar_ECF_ProgramarAliquotaDeICMS.Name = "mnu_Programar_ECF_ProgramarAliquotaDeICMS"
        Me.mnu_Programar_ECF_ProgramarAliquotaDeICMS.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ProgramarAliquotaDeICMS.Text = "Programar Alíquota de ICMS"
        '
        'mnu_Programar_ECF_ArredondamentoTruncamento
        '
        Me.mnu_Programar_ECF_ArredondamentoTruncamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Programar_ECF_ProgramaArredondamento, Me.mnu_Programar_ECF_ProgramaTruncamento})
        Me.mnu_Programar_ECF_ArredondamentoTruncamento.Name = "mnu_Programar_ECF_ArredondamentoTruncamento"
        Me.mnu_Programar_ECF_ArredondamentoTruncamento.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ArredondamentoTruncamento.Text = "Programar Arredondamento ou Truncamento na ECF"
        '
        'mnu_Programar_ECF_ProgramaArredondamento
        '
        Me.mnu_Programar_ECF_ProgramaArredondamento.Name = "mnu_Programar_ECF_ProgramaArredondamento"
        Me.mnu_Programar_ECF_ProgramaArredondamento.Size = New System.Drawing.Size(238, 22)
        Me.mnu_Programar_ECF_ProgramaArredondamento.Text = "Programa Arredondamento"
        '
        'mnu_Programar_ECF_ProgramaTruncamento
        '
        Me.mnu_Programar_ECF_ProgramaTruncamento.Name = "mnu_Programar_ECF_ProgramaTruncamento"
        Me.mnu_Programar_ECF_ProgramaTruncamento.Size = New System.Drawing.Size(238, 22)
        Me.mnu_Programar_ECF_ProgramaTruncamento.Text = "Programa Truncamento"
        '
        'mnu_Programar_ECF_ProgramarFormaDePagamento
        '
        Me.mnu_Programar_ECF_ProgramarFormaDePagamento.Name = "mnu_Programar_ECF_ProgramarFormaDePagamento"
        Me.mnu_Programar_ECF_ProgramarFormaDePagamento.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ProgramarFormaDePagamento.Text = "Programar Forma de Pagamento"
        '
        'mnu_Programar_ECF_ProgramarRelatorioGerencial
        '
        Me.mnu_Programar_ECF_ProgramarRelatorioGerencial.Name = "mnu_Programar_ECF_ProgramarRelatorioGerencial"
        Me.mnu_Programar_ECF_ProgramarRelatorioGerencial.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_ProgramarRelatorioGerencial.Text = "Programar Relatório Gerencial"
        '
        'mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal
        '
        Me.mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal.Name = "mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal"
        Me.mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_Programar_Totalizador_Nao_Fiscal.Text = "Programar Totalizador Não Fiscal"
        '
        'mnu_Programar_ECF_Data_Ultimo_Movimento_RZ
        '
        Me.mnu_Programar_ECF_Data_Ultimo_Movimento_RZ.Name = "mnu_Programar_ECF_Data_Ultimo_Movimento_RZ"
        Me.mnu_Programar_ECF_Data_Ultimo_Movimento_RZ.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_Data_Ultimo_Movimento_RZ.Text = "Retorna Data Do Último Movimento RZ"
        '
        'mnu_Programar_ECF_StatusDaImpressora
        '
        Me.mnu_Programar_ECF_StatusDaImpressora.Name = "mnu_Programar_ECF_StatusDaImpressora"
        Me.mnu_Programar_ECF_StatusDaImpressora.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_StatusDaImpressora.Text = "Status da Impressora"
        '
        'mnu_Programar_ECF_Verifica_Horario_Verao
        '
        Me.mnu_Programar_ECF_Verifica_Horario_Verao.Name = "mnu_Programar_ECF_Verifica_Horario_Verao"
        Me.mnu_Programar_ECF_Verifica_Horario_Verao.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_Verifica_Horario_Verao.Text = "Verifica Horário De Verão"
        '
        'mnu_Programar_ECF_VerificaReducaoZPendente
        '
        Me.mnu_Programar_ECF_VerificaReducaoZPendente.Name = "mnu_Programar_ECF_VerificaReducaoZPendente"
        Me.mnu_Programar_ECF_VerificaReducaoZPendente.Size = New System.Drawing.Size(384, 22)
        Me.mnu_Programar_ECF_VerificaReducaoZPendente.Text = "Verifica Redução Z Pendente"
        '
        'mnu_Outras_Funcoes
        '
        Me.mnu_Outras_Funcoes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Outras_Funcoes_IniciarVenda, Me.mnu_Outras_Funcoes_AlterarQuantidade, Me.mnu_Outras_Funcoes_CancelarItem, Me.mnu_Outras_Funcoes_FecharVenda, Me.mnu_Outras_Funcoes_CancelarCupom, Me.mnu_Outras_Funcoes_AdministracaoTEF, Me.mnu_Outras_Funcoes_Suprimento, Me.mnu_Outras_Funcoes_Sangria, Me.mnu_Outras_Funcoes_AbrirCaixa, Me.mnu_Outras_Funcoes_FecharCaixa, Me.mnu_Outras_Funcoes_TipoDeCodigoProduto, Me.ToolStripSeparator1, Me.mnu_Fiscal_PreVenda, Me.mnu_Outras_Funcoes_Desconto, Me.mnu_Outras_Funcoes_PesquisaAuxiliar, Me.mnu_Outras_Funcoes_PreVendasPendentes, Me.mnu_Outras_Funcoes_Acrescimos, Me.mnu_Fiscal_AbrirDAV, Me.mnu_Fiscal_AbrirDAVOS, Me.mnuAbriarCaixa, Me.ToolStripSeparator11, Me.mnu_Outras_Funcoes_Acrescimo_Item, Me.mnu_Outras_Funcoes_Configurar_Balanca, Me.mnu_Outras_Funcoes_Desconto_Item, Me.mnu_Outras_Funcoes_Configurar_Modelo_Balanca, Me.mnu_Outras_Funcoes_FechamentoCaixa, Me.mnu_Outras_Funcoes_AbrirGaveta, Me.mnu_Outras_Funcoes_ConfigurarIndicadorPresenca, Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente, Me.mnu_Outras_Funcoes_Cancela_Acréscimo_Item, Me.mnu_Outras_Funcoes_Cancela_Desconto_Item, Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto, Me.ToolStripSeparator4, Me.mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal, Me.mnu_Outras_Funcoes_Cancela_Desconto_Total, Me.mnu_Outras_Funcoes_Cancela_Acrescimo_Total, Me.ToolStripSeparator3, Me.mnu_Outras_Funcoes_Cancela_Fechamento_Cupom, Me.ToolStripMenuItem2, Me.mnu_Outras_Funcoes_NotaFiscalPaulista, Me.mnu_Outras_Funcoes_Relatorio_Operador, Me.mnu_Outras_Funcoes_ComunicacaoECF, Me.mnu_Outras_Funcoes_Configurar_Grid, Me.ToolStripSeparator10, Me.mnu_Outras_Funcoes_Leitura_Memoria_Total, Me.btnGerarXMLPafECF})
        Me.mnu_Outras_Funcoes.Name = "mnu_Outras_Funcoes"
        Me.mnu_Outras_Funcoes.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Outras_Funcoes.Text = "Outras Funções"
        '
        'mnu_Outras_Funcoes_IniciarVenda
        '
        Me.mnu_Outras_Funcoes_IniciarVenda.Name = "mnu_Outras_Funcoes_IniciarVenda"
        Me.mnu_Outras_Funcoes_IniciarVenda.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_IniciarVenda.Text = "F2 - Iniciar Venda"
        '
        'mnu_Outras_Funcoes_AlterarQuantidade
        '
        Me.mnu_Outras_Funcoes_AlterarQuantidade.Name = "mnu_Outras_Funcoes_AlterarQuantidade"
        Me.mnu_Outras_Funcoes_AlterarQuantidade.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_AlterarQuantidade.Text = "F3 - Alterar Quantidade"
        '
        'mnu_Outras_Funcoes_CancelarItem
        '
        Me.mnu_Outras_Funcoes_CancelarItem.Name = "mnu_Outras_Funcoes_CancelarItem"
        Me.mnu_Outras_Funcoes_CancelarItem.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_CancelarItem.Text = "F4 - Cancelar Item"
        '
        'mnu_Outras_Funcoes_FecharVenda
        '
        Me.mnu_Outras_Funcoes_FecharVenda.Name = "mnu_Outras_Funcoes_FecharVenda"
        Me.mnu_Outras_Funcoes_FecharVenda.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_FecharVenda.Text = "F5 - Fechar Venda"
        '
        'mnu_Outras_Funcoes_CancelarCupom
        '
        Me.mnu_Outras_Funcoes_CancelarCupom.Name = "mnu_Outras_Funcoes_CancelarCupom"
        Me.mnu_Outras_Funcoes_CancelarCupom.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_CancelarCupom.Text = "F6 - Cancelar Cupom"
        '
        'mnu_Outras_Funcoes_AdministracaoTEF
        '
        Me.mnu_Outras_Funcoes_AdministracaoTEF.Name = "mnu_Outras_Funcoes_AdministracaoTEF"
        Me.mnu_Outras_Funcoes_AdministracaoTEF.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_AdministracaoTEF.Text = "F7 - Administração TEF"
        '
        'mnu_Outras_Funcoes_Suprimento
        '
        Me.mnu_Outras_Funcoes_Suprimento.Name = "mnu_Outras_Funcoes_Suprimento"
        Me.mnu_Outras_Funcoes_Suprimento.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Suprimento.Text = "F8 - Suprimento"
        '
        'mnu_Outras_Funcoes_Sangria
        '
        Me.mnu_Outras_Funcoes_Sangria.Name = "mnu_Outras_Funcoes_Sangria"
        Me.mnu_Outras_Funcoes_Sangria.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Sangria.Text = "F9 - Sangria"
        '
        'mnu_Outras_Funcoes_AbrirCaixa
        '
        Me.mnu_Outras_Funcoes_AbrirCaixa.Name = "mnu_Outras_Funcoes_AbrirCaixa"
        Me.mnu_Outras_Funcoes_AbrirCaixa.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_AbrirCaixa.Text = "F10 - Abrir Caixa"
        '
        'mnu_Outras_Funcoes_FecharCaixa
        '
        Me.mnu_Outras_Funcoes_FecharCaixa.Name = "mnu_Outras_Funcoes_FecharCaixa"
        Me.mnu_Outras_Funcoes_FecharCaixa.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_FecharCaixa.Text = "F11 - Fechar Caixa"
        '
        'mnu_Outras_Funcoes_TipoDeCodigoProduto
        '
        Me.mnu_Outras_Funcoes_TipoDeCodigoProduto.Name = "mnu_Outras_Funcoes_TipoDeCodigoProduto"
        Me.mnu_Outras_Funcoes_TipoDeCodigoProduto.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_TipoDeCodigoProduto.Text = "F12 - Tipo de Código Produto"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Fiscal_PreVenda
        '
        Me.mnu_Fiscal_PreVenda.Name = "mnu_Fiscal_PreVenda"
        Me.mnu_Fiscal_PreVenda.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Fiscal_PreVenda.Text = "CTRL + F3 - Importar Pré-Venda"
        '
        'mnu_Outras_Funcoes_Desconto
        '
        Me.mnu_Outras_Funcoes_Desconto.Name = "mnu_Outras_Funcoes_Desconto"
        Me.mnu_Outras_Funcoes_Desconto.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Desconto.Text = "CTRL + F4 - Desconto"
        '
        'mnu_Outras_Funcoes_PesquisaAuxiliar
        '
        Me.mnu_Outras_Funcoes_PesquisaAuxiliar.Name = "mnu_Outras_Funcoes_PesquisaAuxiliar"
        Me.mnu_Outras_Funcoes_PesquisaAuxiliar.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_PesquisaAuxiliar.Text = "CTRL + F5 - Pesquisa Auxiliar"
        '
        'mnu_Outras_Funcoes_PreVendasPendentes
        '
        Me.mnu_Outras_Funcoes_PreVendasPendentes.Name = "mnu_Outras_Funcoes_PreVendasPendentes"
        Me.mnu_Outras_Funcoes_PreVendasPendentes.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_PreVendasPendentes.Text = "CTRL + F6 - Pré Vendas Pendentes"
        '
        'mnu_Outras_Funcoes_Acrescimos
        '
        Me.mnu_Outras_Funcoes_Acrescimos.Name = "mnu_Outras_Funcoes_Acrescimos"
        Me.mnu_Outras_Funcoes_Acrescimos.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Acrescimos.Text = "CTRL + F7 - Acréscimos"
        '
        'mnu_Fiscal_AbrirDAV
        '
        Me.mnu_Fiscal_AbrirDAV.Name = "mnu_Fiscal_AbrirDAV"
        Me.mnu_Fiscal_AbrirDAV.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Fiscal_AbrirDAV.Text = "CTRL + F8 - Importar DAV"
        '
        'mnu_Fiscal_AbrirDAVOS
        '
        Me.mnu_Fiscal_AbrirDAVOS.Name = "mnu_Fiscal_AbrirDAVOS"
        Me.mnu_Fiscal_AbrirDAVOS.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Fiscal_AbrirDAVOS.Text = "CTRL + F9 - Importar DAV (Ordem Serviço)"
        '
        'mnuAbriarCaixa
        '
        Me.mnuAbriarCaixa.Name = "mnuAbriarCaixa"
        Me.mnuAbriarCaixa.Size = New System.Drawing.Size(365, 22)
        Me.mnuAbriarCaixa.Text = "CTRL + F11 Abrir Caixa"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Outras_Funcoes_Acrescimo_Item
        '
        Me.mnu_Outras_Funcoes_Acrescimo_Item.Name = "mnu_Outras_Funcoes_Acrescimo_Item"
        Me.mnu_Outras_Funcoes_Acrescimo_Item.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Acrescimo_Item.Text = "CTRL + A - Acréscimo do Item"
        '
        'mnu_Outras_Funcoes_Configurar_Balanca
        '
        Me.mnu_Outras_Funcoes_Configurar_Balanca.Name = "mnu_Outras_Funcoes_Configurar_Balanca"
        Me.mnu_Outras_Funcoes_Configurar_Balanca.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Configurar_Balanca.Text = "CTRL + B - Busca Peso Balança"
        '
        'mnu_Outras_Funcoes_Desconto_Item
        '
        Me.mnu_Outras_Funcoes_Desconto_Item.Name = "mnu_Outras_Funcoes_Desconto_Item"
        Me.mnu_Outras_Funcoes_Desconto_Item.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Desconto_Item.Text = "CTRL + D - Desconto do Item"
        '
        'mnu_Outras_Funcoes_Configurar_Modelo_Balanca
        '
        Me.mnu_Outras_Funcoes_Configurar_Modelo_Balanca.Name = "mnu_Outras_Funcoes_Configurar_Modelo_Balanca"
        Me.mnu_Outras_Funcoes_Configurar_Modelo_Balanca.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Configurar_Modelo_Balanca.Text = "CTRL + E - Configura Modelo Balança"
        '
        'mnu_Outras_Funcoes_FechamentoCaixa
        '
        Me.mnu_Outras_Funcoes_FechamentoCaixa.Name = "mnu_Outras_Funcoes_FechamentoCaixa"
        Me.mnu_Outras_Funcoes_FechamentoCaixa.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_FechamentoCaixa.Text = "CTRL + F - Fechamento De Caixa"
        '
        'mnu_Outras_Funcoes_AbrirGaveta
        '
        Me.mnu_Outras_Funcoes_AbrirGaveta.Name = "mnu_Outras_Funcoes_AbrirGaveta"
        Me.mnu_Outras_Funcoes_AbrirGaveta.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_AbrirGaveta.Text = "CTRL + G - Abrir Gaveta"
        '
        'mnu_Outras_Funcoes_ConfigurarIndicadorPresenca
        '
        Me.mnu_Outras_Funcoes_ConfigurarIndicadorPresenca.Name = "mnu_Outras_Funcoes_ConfigurarIndicadorPresenca"
        Me.mnu_Outras_Funcoes_ConfigurarIndicadorPresenca.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_ConfigurarIndicadorPresenca.Text = "CTRL + S - Configurar Indicador Presença"
        '
        'mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente
        '
        Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Name = "mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente"
        Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Informar_NF_Emitida_Manualmente.Text = "CTRL + F2 - Informar NF Emitida Manualmente"
        '
        'mnu_Outras_Funcoes_Cancela_Acréscimo_Item
        '
        Me.mnu_Outras_Funcoes_Cancela_Acréscimo_Item.Name = "mnu_Outras_Funcoes_Cancela_Acréscimo_Item"
        Me.mnu_Outras_Funcoes_Cancela_Acréscimo_Item.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Acréscimo_Item.Text = "SHIFT + A - Cancela Acréscimo do Item"
        '
        'mnu_Outras_Funcoes_Cancela_Desconto_Item
        '
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Item.Name = "mnu_Outras_Funcoes_Cancela_Desconto_Item"
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Item.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Item.Text = "SHIFT + D - Cancela Desconto do Item"
        '
        'mnu_Outras_Funcoes_Recarregar_Forma_Pagto
        '
        Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Name = "mnu_Outras_Funcoes_Recarregar_Forma_Pagto"
        Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Recarregar_Forma_Pagto.Text = "SHIFT + M - Recarregar Formas de Pagamento"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal
        '
        Me.mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal.Name = "mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal"
        Me.mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Recebimento_Nao_Fiscal.Text = "SHIFT + F10 - Cancela Recebimento Não Fiscal"
        '
        'mnu_Outras_Funcoes_Cancela_Desconto_Total
        '
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Total.Name = "mnu_Outras_Funcoes_Cancela_Desconto_Total"
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Total.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Desconto_Total.Text = "SHIFT + F11 - Cancela Desconto Total do Cupom"
        '
        'mnu_Outras_Funcoes_Cancela_Acrescimo_Total
        '
        Me.mnu_Outras_Funcoes_Cancela_Acrescimo_Total.Name = "mnu_Outras_Funcoes_Cancela_Acrescimo_Total"
        Me.mnu_Outras_Funcoes_Cancela_Acrescimo_Total.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Acrescimo_Total.Text = "SHIFT + F12 - Cancela Acréscimo Total do Cupom"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Outras_Funcoes_Cancela_Fechamento_Cupom
        '
        Me.mnu_Outras_Funcoes_Cancela_Fechamento_Cupom.Name = "mnu_Outras_Funcoes_Cancela_Fechamento_Cupom"
        Me.mnu_Outras_Funcoes_Cancela_Fechamento_Cupom.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Cancela_Fechamento_Cupom.Text = "ESC - Cancela Fechamento Cupom"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Outras_Funcoes_NotaFiscalPaulista
        '
        Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Name = "mnu_Outras_Funcoes_NotaFiscalPaulista"
        Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Text = "Nota Fiscal Paulista-CAT52"
        Me.mnu_Outras_Funcoes_NotaFiscalPaulista.Visible = False
        '
        'mnu_Outras_Funcoes_Relatorio_Operador
        '
        Me.mnu_Outras_Funcoes_Relatorio_Operador.Name = "mnu_Outras_Funcoes_Relatorio_Operador"
        Me.mnu_Outras_Funcoes_Relatorio_Operador.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Relatorio_Operador.Text = "Emissão Relatório Operador"
        '
        'mnu_Outras_Funcoes_ComunicacaoECF
        '
        Me.mnu_Outras_Funcoes_ComunicacaoECF.Enabled = False
        Me.mnu_Outras_Funcoes_ComunicacaoECF.Name = "mnu_Outras_Funcoes_ComunicacaoECF"
        Me.mnu_Outras_Funcoes_ComunicacaoECF.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_ComunicacaoECF.Text = "Comunicação ECF"
        '
        'mnu_Outras_Funcoes_Configurar_Grid
        '
        Me.mnu_Outras_Funcoes_Configurar_Grid.Name = "mnu_Outras_Funcoes_Configurar_Grid"
        Me.mnu_Outras_Funcoes_Configurar_Grid.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Configurar_Grid.Text = "Configurar Visualização dos Produtos"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(362, 6)
        '
        'mnu_Outras_Funcoes_Leitura_Memoria_Total
        '
        Me.mnu_Outras_Funcoes_Leitura_Memoria_Total.Name = "mnu_Outras_Funcoes_Leitura_Memoria_Total"
        Me.mnu_Outras_Funcoes_Leitura_Memoria_Total.Size = New System.Drawing.Size(365, 22)
        Me.mnu_Outras_Funcoes_Leitura_Memoria_Total.Text = "Leitura Memória Fiscal Total - LMF"
        '
        'btnGerarXMLPafECF
        '
        Me.btnGerarXMLPafECF.Name = "btnGerarXMLPafECF"
        Me.btnGerarXMLPafECF.Size = New System.Drawing.Size(365, 22)
        Me.btnGerarXMLPafECF.Text = "Gerar Identifiacação Mivorio PAF-ECF"
        Me.btnGerarXMLPafECF.Visible = False
        '
        'mnu_Fiscal_TEF
        '
        Me.mnu_Fiscal_TEF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Fiscal_TEF_Pagamento_Avulso, Me.mnu_Fiscal_TEF_Adiantamento, Me.mnu_Fiscal_TEF_CancelamentoCNC})
        Me.mnu_Fiscal_TEF.Name = "mnu_Fiscal_TEF"
        Me.mnu_Fiscal_TEF.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_TEF.Text = "TEF"
        '
        'mnu_Fiscal_TEF_Pagamento_Avulso
        '
        Me.mnu_Fiscal_TEF_Pagamento_Avulso.Name = "mnu_Fiscal_TEF_Pagamento_Avulso"
        Me.mnu_Fiscal_TEF_Pagamento_Avulso.Size = New System.Drawing.Size(305, 22)
        Me.mnu_Fiscal_TEF_Pagamento_Avulso.Text = "SHIFT + P - Pagamento de Títulos - TEF"
        '
        'mnu_Fiscal_TEF_Adiantamento
        '
        Me.mnu_Fiscal_TEF_Adiantamento.Name = "mnu_Fiscal_TEF_Adiantamento"
        Me.mnu_Fiscal_TEF_Adiantamento.Size = New System.Drawing.Size(305, 22)
        Me.mnu_Fiscal_TEF_Adiantamento.Text = "SHIFT + T - Adiantamento - TEF"
        '
        'mnu_Fiscal_TEF_CancelamentoCNC
        '
        Me.mnu_Fiscal_TEF_CancelamentoCNC.Enabled = False
        Me.mnu_Fiscal_TEF_CancelamentoCNC.Name = "mnu_Fiscal_TEF_CancelamentoCNC"
        Me.mnu_Fiscal_TEF_CancelamentoCNC.Size = New System.Drawing.Size(305, 22)
        Me.mnu_Fiscal_TEF_CancelamentoCNC.Text = "Cancelamento CNC"
        '
        'mnu_Financeiro
        '
        Me.mnu_Financeiro.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Financeiro_BaixaDeTitulos})
        Me.mnu_Financeiro.Name = "mnu_Financeiro"
        Me.mnu_Financeiro.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Financeiro.Text = "Financeiro"
        '
        'mnu_Financeiro_BaixaDeTitulos
        '
        Me.mnu_Financeiro_BaixaDeTitulos.Name = "mnu_Financeiro_BaixaDeTitulos"
        Me.mnu_Financeiro_BaixaDeTitulos.Size = New System.Drawing.Size(235, 22)
        Me.mnu_Financeiro_BaixaDeTitulos.Text = "SHIFT + F - Baixa de Títulos"
        '
        'mnu_Fiscal_NFCe
        '
        Me.mnu_Fiscal_NFCe.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Fiscal_NFCe_Gerenciar, Me.mnu_Fiscal_NFCe_Inutilizar, Me.mnu_Fiscal_NFCe_Certificado, Me.mnu_Fiscal_NFCe_Configuracoes, Me.mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE, Me.mnuCentralCertificado})
        Me.mnu_Fiscal_NFCe.Name = "mnu_Fiscal_NFCe"
        Me.mnu_Fiscal_NFCe.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_NFCe.Text = "NFC-e"
        Me.mnu_Fiscal_NFCe.Visible = False
        '
        'mnu_Fiscal_NFCe_Gerenciar
        '
        Me.mnu_Fiscal_NFCe_Gerenciar.Name = "mnu_Fiscal_NFCe_Gerenciar"
        Me.mnu_Fiscal_NFCe_Gerenciar.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_NFCe_Gerenciar.Text = "SHIFT + F8 - Gerenciar NFC-e"
        '
        'mnu_Fiscal_NFCe_Inutilizar
        '
        Me.mnu_Fiscal_NFCe_Inutilizar.Name = "mnu_Fiscal_NFCe_Inutilizar"
        Me.mnu_Fiscal_NFCe_Inutilizar.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_NFCe_Inutilizar.Text = "SHIFT + F9 - Inutilizar NFC-e"
        '
        'mnu_Fiscal_NFCe_Certificado
        '
        Me.mnu_Fiscal_NFCe_Certificado.Name = "mnu_Fiscal_NFCe_Certificado"
        Me.mnu_Fiscal_NFCe_Certificado.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_NFCe_Certificado.Text = "SHIFT + C - Selecionar Certificado Digital"
        '
        'mnu_Fiscal_NFCe_Configuracoes
        '
        Me.mnu_Fiscal_NFCe_Configuracoes.Name = "mnu_Fiscal_NFCe_Configuracoes"
        Me.mnu_Fiscal_NFCe_Configuracoes.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_NFCe_Configuracoes.Text = "SHIFT + E - Configurações"
        '
        'mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE
        '
        Me.mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE.Name = "mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE"
        Me.mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE.Text = "Gerenciamento de Arquivo NFC-e"
        '
        'mnuCentralCertificado
        '
        Me.mnuCentralCertificado.Name = "mnuCentralCertificado"
        Me.mnuCentralCertificado.Size = New System.Drawing.Size(314, 22)
        Me.mnuCentralCertificado.Text = "Central de Certificados (...)"
        '
        'mnu_Fiscal_SAT_CFE
        '
        Me.mnu_Fiscal_SAT_CFE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Fiscal_SATCFe_Cadastro, Me.mnu_Fiscal_SATCFe_Consultas, Me.mnu_Fiscal_SAT_ConsultaLOG, Me.mnu_Fiscal_SATCFe_Separador_1, Me.mnu_Ativar_Software_SAT, Me.mnu_Atualiza_Software_SAT, Me.mnu_Bloquear_SAT, Me.mnu_Desbloquear_SAT, Me.mnu_Fiscal_SATCFe_Gerenciar, Me.mnu_Fiscal_SAT_CFe_Certificado, Me.mnu_Fiscal_SATCFe_Configuracoes, Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE, Me.mnu_ConfiguracaoInterfaceRedeSATCFe, Me.mnu_SAT_TrocaCodigoAtivacao, Me.mnu_SAT_Gerenciar_XML})
        Me.mnu_Fiscal_SAT_CFE.Name = "mnu_Fiscal_SAT_CFE"
        Me.mnu_Fiscal_SAT_CFE.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_SAT_CFE.Text = "SAT CF-e"
        Me.mnu_Fiscal_SAT_CFE.Visible = False
        '
        'mnu_Fiscal_SATCFe_Cadastro
        '
        Me.mnu_Fiscal_SATCFe_Cadastro.Name = "mnu_Fiscal_SATCFe_Cadastro"
        Me.mnu_Fiscal_SATCFe_Cadastro.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SATCFe_Cadastro.Text = "Ativação do Equipamento"
        '
        'mnu_Fiscal_SATCFe_Consultas
        '
        Me.mnu_Fiscal_SATCFe_Consultas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Fiscal_SATCFe_Consulta_Status, Me.mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao, Me.mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT, Me.mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim})
        Me.mnu_Fiscal_SATCFe_Consultas.Name = "mnu_Fiscal_SATCFe_Consultas"
        Me.mnu_Fiscal_SATCFe_Consultas.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SATCFe_Consultas.Text = "Consultas SAT CF-e"
        '
        'mnu_Fiscal_SATCFe_Consulta_Status
        '
        Me.mnu_Fiscal_SATCFe_Consulta_Status.Name = "mnu_Fiscal_SATCFe_Consulta_Status"
        Me.mnu_Fiscal_SATCFe_Consulta_Status.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Fiscal_SATCFe_Consulta_Status.Text = "Consultar Status"
        '
        'mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao
        '
        Me.mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao.Name = "mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao"
        Me.mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Fiscal_SATCFe_Consulta_Ultima_Sessao.Text = "Consultar Última Sessão"
        '
        'mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT
        '
        Me.mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT.Name = "mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT"
        Me.mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT.Text = "Consultar Comunicação AC-SAT"
        '
        'mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim
        '
        Me.mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim.Name = "mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim"
        Me.mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim.Size = New System.Drawing.Size(259, 22)
        Me.mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim.Text = "Teste Fim-a-Fim"
        '
        'mnu_Fiscal_SAT_ConsultaLOG
        '
        Me.mnu_Fiscal_SAT_ConsultaLOG.Name = "mnu_Fiscal_SAT_ConsultaLOG"
        Me.mnu_Fiscal_SAT_ConsultaLOG.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SAT_ConsultaLOG.Text = "Consultar LOGs SAT"
        '
        'mnu_Fiscal_SATCFe_Separador_1
        '
        Me.mnu_Fiscal_SATCFe_Separador_1.Name = "mnu_Fiscal_SATCFe_Separador_1"
        Me.mnu_Fiscal_SATCFe_Separador_1.Size = New System.Drawing.Size(311, 6)
        '
        'mnu_Ativar_Software_SAT
        '
        Me.mnu_Ativar_Software_SAT.Name = "mnu_Ativar_Software_SAT"
        Me.mnu_Ativar_Software_SAT.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Ativar_Software_SAT.Text = "Ativar Software SAT"
        Me.mnu_Ativar_Software_SAT.Visible = False
        '
        'mnu_Atualiza_Software_SAT
        '
        Me.mnu_Atualiza_Software_SAT.Name = "mnu_Atualiza_Software_SAT"
        Me.mnu_Atualiza_Software_SAT.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Atualiza_Software_SAT.Text = "Atualizar Software SAT"
        '
        'mnu_Bloquear_SAT
        '
        Me.mnu_Bloquear_SAT.Name = "mnu_Bloquear_SAT"
        Me.mnu_Bloquear_SAT.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Bloquear_SAT.Text = "Bloquear SAT"
        '
        'mnu_Desbloquear_SAT
        '
        Me.mnu_Desbloquear_SAT.Name = "mnu_Desbloquear_SAT"
        Me.mnu_Desbloquear_SAT.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Desbloquear_SAT.Text = "Desbloquear SAT"
        '
        'mnu_Fiscal_SATCFe_Gerenciar
        '
        Me.mnu_Fiscal_SATCFe_Gerenciar.Name = "mnu_Fiscal_SATCFe_Gerenciar"
        Me.mnu_Fiscal_SATCFe_Gerenciar.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SATCFe_Gerenciar.Text = "SHIFT + F8 - Gerenciar SAT CF-e"
        '
        'mnu_Fiscal_SAT_CFe_Certificado
        '
        Me.mnu_Fiscal_SAT_CFe_Certificado.Name = "mnu_Fiscal_SAT_CFe_Certificado"
        Me.mnu_Fiscal_SAT_CFe_Certificado.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SAT_CFe_Certificado.Text = "SHIFT + C - Selecionar Certificado Digital"
        '
        'mnu_Fiscal_SATCFe_Configuracoes
        '
        Me.mnu_Fiscal_SATCFe_Configuracoes.Name = "mnu_Fiscal_SATCFe_Configuracoes"
        Me.mnu_Fiscal_SATCFe_Configuracoes.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SATCFe_Configuracoes.Text = "SHIFT + E - Configurações"
        '
        'mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE
        '
        Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE.Name = "mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE"
        Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE.Size = New System.Drawing.Size(314, 22)
        Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE.Text = "Gerenciamento de Arquivo SAT CF-e"
        Me.mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE.Visible = False
        '
        'mnu_ConfiguracaoInterfaceRedeSATCFe
        '
        Me.mnu_ConfiguracaoInterfaceRedeSATCFe.Name = "mnu_ConfiguracaoInterfaceRedeSATCFe"
        Me.mnu_ConfiguracaoInterfaceRedeSATCFe.Size = New System.Drawing.Size(314, 22)
        Me.mnu_ConfiguracaoInterfaceRedeSATCFe.Text = "Configuração Interface Rede SAT CF-e"
        '
        'mnu_SAT_TrocaCodigoAtivacao
        '
        Me.mnu_SAT_TrocaCodigoAtivacao.Name = "mnu_SAT_TrocaCodigoAtivacao"
        Me.mnu_SAT_TrocaCodigoAtivacao.Size = New System.Drawing.Size(314, 22)
        Me.mnu_SAT_TrocaCodigoAtivacao.Text = "Troca do Código de Ativação"
        '
        'mnu_SAT_Gerenciar_XML
        '
        Me.mnu_SAT_Gerenciar_XML.Name = "mnu_SAT_Gerenciar_XML"
        Me.mnu_SAT_Gerenciar_XML.Size = New System.Drawing.Size(314, 22)
        Me.mnu_SAT_Gerenciar_XML.Text = "Exportar Arquivos XML"
        '
        'mnuMFE
        '
        Me.mnuMFE.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AtivaçãoDoEquipamentoToolStripMenuItem, Me.mnuConsultaStatus, Me.mnuGerenciarMFE, Me.mnuCadastroPos, Me.mnuExportarArquivosXml})
        Me.mnuMFE.Name = "mnuMFE"
        Me.mnuMFE.Size = New System.Drawing.Size(419, 22)
        Me.mnuMFE.Text = "MFE"
        Me.mnuMFE.Visible = False
        '
        'AtivaçãoDoEquipamentoToolStripMenuItem
        '
        Me.AtivaçãoDoEquipamentoToolStripMenuItem.Name = "AtivaçãoDoEquipamentoToolStripMenuItem"
        Me.AtivaçãoDoEquipamentoToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AtivaçãoDoEquipamentoToolStripMenuItem.Text = "Ativação do Equipamento"
        '
        'mnuConsultaStatus
        '
        Me.mnuConsultaStatus.Name = "mnuConsultaStatus"
        Me.mnuConsultaStatus.Size = New System.Drawing.Size(226, 22)
        Me.mnuConsultaStatus.Text = "Consulta Status"
        '
        'mnuGerenciarMFE
        '
        Me.mnuGerenciarMFE.Name = "mnuGerenciarMFE"
        Me.mnuGerenciarMFE.Size = New System.Drawing.Size(226, 22)
        Me.mnuGerenciarMFE.Text = "Gerenciar MF-e"
        '
        'mnuCadastroPos
        '
        Me.mnuCadastroPos.Name = "mnuCadastroPos"
        Me.mnuCadastroPos.Size = New System.Drawing.Size(226, 22)
        Me.mnuCadastroPos.Text = "POS"
        '
        'mnuExportarArquivosXml
        '
        Me.mnuExportarArquivosXml.Name = "mnuExportarArquivosXml"
        Me.mnuExportarArquivosXml.Size = New System.Drawing.Size(226, 22)
        Me.mnuExportarArquivosXml.Text = "Exportar Arquivos XML"
        '
        'GerenciamentoBlocoXToolStripMenuItem
        '
        Me.GerenciamentoBlocoXToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogReduçaoZToolStripMenuItem, Me.LogEstoqueToolStripMenuItem})
        Me.GerenciamentoBlocoXToolStripMenuItem.Name = "GerenciamentoBlocoXToolStripMenuItem"
        Me.GerenciamentoBlocoXToolStripMenuItem.Size = New System.Drawing.Size(419, 22)
        Me.GerenciamentoBlocoXToolStripMenuItem.Text = "Gerenciamento Bloco X"
        '
        'LogReduçaoZToolStripMenuItem
        '
        Me.LogReduçaoZToolStripMenuItem.Name = "LogReduçaoZToolStripMenuItem"
        Me.LogReduçaoZToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.LogReduçaoZToolStripMenuItem.Tag = "frmLogReducaoZ"
        Me.LogReduçaoZToolStripMenuItem.Text = "Log Reduçao Z"
        '
        'LogEstoqueToolStripMenuItem
        '
        Me.LogEstoqueToolStripMenuItem.Name = "LogEstoqueToolStripMenuItem"
        Me.LogEstoqueToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.LogEstoqueToolStripMenuItem.Tag = "frmLogEstoque"
        Me.LogEstoqueToolStripMenuItem.Text = "Log Estoque"
        '
        'mnu_Fiscal_ReducaoZ
        '
        Me.mnu_Fiscal_ReducaoZ.Name = "mnu_Fiscal_ReducaoZ"
        Me.mnu_Fiscal_ReducaoZ.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ReducaoZ.Text = "Redução Z - Fechamento Caixa"
        '
        'mnu_Fiscal_MovRedZ
        '
        Me.mnu_Fiscal_MovRedZ.Name = "mnu_Fiscal_MovRedZ"
        Me.mnu_Fiscal_MovRedZ.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_MovRedZ.Text = "Gerar Movimento Redução Z"
        '
        'mnu_Fiscal_ImprimirCarne
        '
        Me.mnu_Fiscal_ImprimirCarne.Name = "mnu_Fiscal_ImprimirCarne"
        Me.mnu_Fiscal_ImprimirCarne.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ImprimirCarne.Text = "SHIFT + R - Reimprimir Carnê"
        Me.mnu_Fiscal_ImprimirCarne.Visible = False
        '
        'mnu_Fiscal_ImprimirTrocaMercadoria
        '
        Me.mnu_Fiscal_ImprimirTrocaMercadoria.Name = "mnu_Fiscal_ImprimirTrocaMercadoria"
        Me.mnu_Fiscal_ImprimirTrocaMercadoria.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ImprimirTrocaMercadoria.Text = "SHIFT + Y - Reimprimir Comprovante Troca de Mercadoria"
        '
        'mnu_Fiscal_ImprimirComprovanteEntrega
        '
        Me.mnu_Fiscal_ImprimirComprovanteEntrega.Name = "mnu_Fiscal_ImprimirComprovanteEntrega"
        Me.mnu_Fiscal_ImprimirComprovanteEntrega.Size = New System.Drawing.Size(419, 22)
        Me.mnu_Fiscal_ImprimirComprovanteEntrega.Text = "Imprimir Comprovante Entrega"
        Me.mnu_Fiscal_ImprimirComprovanteEntrega.Visible = False
        '
        'RecarregarVendaCancelada
        '
        Me.RecarregarVendaCancelada.Name = "RecarregarVendaCancelada"
        Me.RecarregarVendaCancelada.Size = New System.Drawing.Size(32, 19)
        '
        'pnl_Dados_Produto
        '
        Me.pnl_Dados_Produto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnl_Dados_Produto.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Dados_Produto.Controls.Add(Me.txt_VlUnitario)
        Me.pnl_Dados_Produto.Controls.Add(Me.pb_Importacao)
        Me.pnl_Dados_Produto.Controls.Add(Me.txt_Codigo_Barra)
        Me.pnl_Dados_Produto.Controls.Add(Me.txt_NrQuantidade)
        Me.pnl_Dados_Produto.Controls.Add(Me.lbl_VlSubTotal_Produto)
        Me.pnl_Dados_Produto.Controls.Add(Me.lbl_Codigo_Pesquisa)
        Me.pnl_Dados_Produto.Controls.Add(Me.Label20)
        Me.pnl_Dados_Produto.Controls.Add(Me.Label3)
        Me.pnl_Dados_Produto.Controls.Add(Me.Label2)
        Me.pnl_Dados_Produto.Location = New System.Drawing.Point(14, 256)
        Me.pnl_Dados_Produto.Name = "pnl_Dados_Produto"
        Me.pnl_Dados_Produto.Size = New System.Drawing.Size(244, 291)
        Me.pnl_Dados_Produto.TabIndex = 59
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlUnitario.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlUnitario.Enabled = False
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_VlUnitario.Location = New System.Drawing.Point(9, 155)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(225, 33)
        Me.txt_VlUnitario.TabIndex = 56
        Me.txt_VlUnitario.Text = "0,00"
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pb_Importacao
        '
        Me.pb_Importacao.BackColor = System.Drawing.Color.SkyBlue
        Me.pb_Importacao.Location = New System.Drawing.Point(9, 259)
        Me.pb_Importacao.Name = "pb_Importacao"
        Me.pb_Importacao.Size = New System.Drawing.Size(225, 23)
        Me.pb_Importacao.TabIndex = 55
        Me.pb_Importacao.Visible = False
        '
        'lbl_VlSubTotal_Produto
        '
        Me.lbl_VlSubTotal_Produto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lbl_VlSubTotal_Produto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_VlSubTotal_Produto.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlSubTotal_Produto.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lbl_VlSubTotal_Produto.Location = New System.Drawing.Point(9, 217)
        Me.lbl_VlSubTotal_Produto.Name = "lbl_VlSubTotal_Produto"
        Me.lbl_VlSubTotal_Produto.Size = New System.Drawing.Size(225, 39)
        Me.lbl_VlSubTotal_Produto.TabIndex = 53
        Me.lbl_VlSubTotal_Produto.Text = "0,00"
        Me.lbl_VlSubTotal_Produto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnl_Cabecalho
        '
        Me.pnl_Cabecalho.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnl_Cabecalho.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnl_Cabecalho.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Cabecalho.Controls.Add(Me.lbl_Empresa)
        Me.pnl_Cabecalho.Controls.Add(Me.pnl_Logo_Mivorio)
        Me.pnl_Cabecalho.Controls.Add(Me.pb_Empresa)
        Me.pnl_Cabecalho.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cabecalho.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Cabecalho.Name = "pnl_Cabecalho"
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(1188, 60)
        Me.pnl_Cabecalho.TabIndex = 64
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lbl_Empresa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Empresa.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Empresa.Location = New System.Drawing.Point(58, 0)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(900, 58)
        Me.lbl_Empresa.TabIndex = 64
        Me.lbl_Empresa.Text = "NOME EMPRESA"
        Me.lbl_Empresa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Logo_Mivorio
        '
        Me.pnl_Logo_Mivorio.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Logo_Mivorio.Controls.Add(Me.Label6)
        Me.pnl_Logo_Mivorio.Controls.Add(Me.pb_Logo)
        Me.pnl_Logo_Mivorio.Controls.Add(Me.Label4)
        Me.pnl_Logo_Mivorio.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl_Logo_Mivorio.Location = New System.Drawing.Point(958, 0)
        Me.pnl_Logo_Mivorio.Name = "pnl_Logo_Mivorio"
        Me.pnl_Logo_Mivorio.Size = New System.Drawing.Size(228, 58)
        Me.pnl_Logo_Mivorio.TabIndex = 63
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(80, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(117, 21)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "EMPRESARIAL"
        '
        'pb_Logo
        '
        Me.pb_Logo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pb_Logo.BackColor = System.Drawing.Color.Transparent
        Me.pb_Logo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pb_Logo.Image = My.Resources.Resources.MivorioLogoPng
        Me.pb_Logo.Location = New System.Drawing.Point(8, 5)
        Me.pb_Logo.Name = "pb_Logo"
        Me.pb_Logo.Size = New System.Drawing.Size(48, 48)
        Me.pb_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb_Logo.TabIndex = 56
        Me.pb_Logo.TabStop = False
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(69, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 21)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "PDV - MIVORIO"
        '
        'pb_Empresa
        '
        Me.pb_Empresa.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pb_Empresa.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pb_Empresa.Dock = System.Windows.Forms.DockStyle.Left
        Me.pb_Empresa.Location = New System.Drawing.Point(0, 0)
        Me.pb_Empresa.Name = "pb_Empresa"
        Me.pb_Empresa.Size = New System.Drawing.Size(58, 58)
        Me.pb_Empresa.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_Empresa.TabIndex = 61
        Me.pb_Empresa.TabStop = False
        '
        'pnl_Principal
        '
        Me.pnl_Principal.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Principal.Controls.Add(Me.pnl_Pagamento)
        Me.pnl_Principal.Controls.Add(Me.pnlNFPafSCAuxiliar)
        Me.pnl_Principal.Controls.Add(Me.lblSucessoTransmissao)
        Me.pnl_Principal.Controls.Add(Me.lab_VlTotal_Venda)
        Me.pnl_Principal.Controls.Add(Me.lbl_VlTotal_Venda)
        Me.pnl_Principal.Controls.Add(Me.lab_VlSubTotal_Venda)
        Me.pnl_Principal.Controls.Add(Me.lbl_VlSubTotal_Venda)
        Me.pnl_Principal.Controls.Add(Me.lbl_ECF_Somente_Consulta)
        Me.pnl_Principal.Controls.Add(Me.lbl_Troco)
        Me.pnl_Principal.Controls.Add(Me.lbl_Menu_Fiscal)
        Me.pnl_Principal.Controls.Add(Me.pnl_Imagem_Produto)
        Me.pnl_Principal.Controls.Add(Me.dgv_Produtos)
        Me.pnl_Principal.Controls.Add(Me.rhtCupom)
        Me.pnl_Principal.Controls.Add(Me.pnl_Dados_Produto)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1188, 640)
        Me.pnl_Principal.TabIndex = 67
        '
        'pnl_Pagamento
        '
        Me.pnl_Pagamento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_Pagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Pagamento.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnl_Pagamento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Pagamento.Controls.Add(Me.lblJuroComposto)
        Me.pnl_Pagamento.Controls.Add(Me.txtValorJuroComposto)
        Me.pnl_Pagamento.Controls.Add(Me.pnlNFPafSC)
        Me.pnl_Pagamento.Controls.Add(Me.btn_Forma_Pagamento_Parcelas)
        Me.pnl_Pagamento.Controls.Add(Me.lbl_Convenio)
        Me.pnl_Pagamento.Controls.Add(Me.lbl_Pessoa_Compradora)
        Me.pnl_Pagamento.Controls.Add(Me.Label1)
        Me.pnl_Pagamento.Controls.Add(Me.lab_Cliente)
        Me.pnl_Pagamento.Controls.Add(Me.lbl_Vendedor)
        Me.pnl_Pagamento.Controls.Add(Me.lab_Vendedor)
        Me.pnl_Pagamento.Controls.Add(Me.txt_Vendedor)
        Me.pnl_Pagamento.Controls.Add(Me.lbl_Cliente)
        Me.pnl_Pagamento.Controls.Add(Me.txt_Cliente)
        Me.pnl_Pagamento.Controls.Add(Me.Label5)
        Me.pnl_Pagamento.Controls.Add(Me.lab_FormaPagamento)
        Me.pnl_Pagamento.Controls.Add(Me.txt_VlPagar)
        Me.pnl_Pagamento.Controls.Add(Me.cmb_FormaPagamento)
        Me.pnl_Pagamento.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnl_Pagamento.Location = New System.Drawing.Point(264, 65)
        Me.pnl_Pagamento.Name = "pnl_Pagamento"
        Me.pnl_Pagamento.Size = New System.Drawing.Size(911, 343)
        Me.pnl_Pagamento.TabIndex = 1
        Me.pnl_Pagamento.Visible = False
        '
        'lblJuroComposto
        '
        Me.lblJuroComposto.AutoSize = True
        Me.lblJuroComposto.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJuroComposto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lblJuroComposto.Location = New System.Drawing.Point(214, 233)
        Me.lblJuroComposto.Name = "lblJuroComposto"
        Me.lblJuroComposto.Size = New System.Drawing.Size(187, 21)
        Me.lblJuroComposto.TabIndex = 86
        Me.lblJuroComposto.Text = "VL C/ JURO COMPOSTO"
        Me.lblJuroComposto.Visible = False
        '
        'txtValorJuroComposto
        '
        Me.txtValorJuroComposto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtValorJuroComposto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorJuroComposto.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorJuroComposto.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtValorJuroComposto.Location = New System.Drawing.Point(214, 261)
        Me.txtValorJuroComposto.Name = "txtValorJuroComposto"
        Me.txtValorJuroComposto.ReadOnly = True
        Me.txtValorJuroComposto.Size = New System.Drawing.Size(189, 33)
        Me.txtValorJuroComposto.TabIndex = 85
        Me.txtValorJuroComposto.Text = "0,00"
        Me.txtValorJuroComposto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtValorJuroComposto.Visible = False
        '
        'pnlNFPafSC
        '
        Me.pnlNFPafSC.Controls.Add(Me.txtSerieNota)
        Me.pnlNFPafSC.Controls.Add(Me.cbxGerarNFPafSC)
        Me.pnlNFPafSC.Controls.Add(Me.Label7)
        Me.pnlNFPafSC.Controls.Add(Me.txtNumeroDocumento)
        Me.pnlNFPafSC.Controls.Add(Me.Label8)
        Me.pnlNFPafSC.Location = New System.Drawing.Point(650, 39)
        Me.pnlNFPafSC.Name = "pnlNFPafSC"
        Me.pnlNFPafSC.Size = New System.Drawing.Size(247, 162)
        Me.pnlNFPafSC.TabIndex = 76
        Me.pnlNFPafSC.Visible = False
        '
        'txtSerieNota
        '
        Me.txtSerieNota.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtSerieNota.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSerieNota.Enabled = False
        Me.txtSerieNota.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerieNota.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtSerieNota.Location = New System.Drawing.Point(5, 32)
        Me.txtSerieNota.Name = "txtSerieNota"
        Me.txtSerieNota.Size = New System.Drawing.Size(225, 33)
        Me.txtSerieNota.TabIndex = 57
        Me.txtSerieNota.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbxGerarNFPafSC
        '
        Me.cbxGerarNFPafSC.AutoSize = True
        Me.cbxGerarNFPafSC.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cbxGerarNFPafSC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.cbxGerarNFPafSC.Location = New System.Drawing.Point(48, 136)
        Me.cbxGerarNFPafSC.Name = "cbxGerarNFPafSC"
        Me.cbxGerarNFPafSC.Size = New System.Drawing.Size(138, 21)
        Me.cbxGerarNFPafSC.TabIndex = 75
        Me.cbxGerarNFPafSC.Text = "[ SHIFT + N - NF ]"
        Me.cbxGerarNFPafSC.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(5, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 21)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "SÉRIE NOTA"
        '
        'txtNumeroDocumento
        '
        Me.txtNumeroDocumento.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtNumeroDocumento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroDocumento.Enabled = False
        Me.txtNumeroDocumento.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroDocumento.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtNumeroDocumento.Location = New System.Drawing.Point(5, 95)
        Me.txtNumeroDocumento.Name = "txtNumeroDocumento"
        Me.txtNumeroDocumento.Size = New System.Drawing.Size(225, 33)
        Me.txtNumeroDocumento.TabIndex = 73
        Me.txtNumeroDocumento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(5, 68)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(188, 21)
        Me.Label8.TabIndex = 74
        Me.Label8.Text = "NÚMERO DOCUMENTO"
        '
        'btn_Forma_Pagamento_Parcelas
        '
        Me.btn_Forma_Pagamento_Parcelas.Location = New System.Drawing.Point(485, 193)
        Me.btn_Forma_Pagamento_Parcelas.Name = "btn_Forma_Pagamento_Parcelas"
        Me.btn_Forma_Pagamento_Parcelas.Size = New System.Drawing.Size(31, 31)
        Me.btn_Forma_Pagamento_Parcelas.TabIndex = 84
        Me.btn_Forma_Pagamento_Parcelas.Text = "$$"
        Me.btn_Forma_Pagamento_Parcelas.UseVisualStyleBackColor = True
        '
        'lbl_Convenio
        '
        Me.lbl_Convenio.AutoSize = True
        Me.lbl_Convenio.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_Convenio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Convenio.Location = New System.Drawing.Point(260, 302)
        Me.lbl_Convenio.Name = "lbl_Convenio"
        Me.lbl_Convenio.Size = New System.Drawing.Size(95, 21)
        Me.lbl_Convenio.TabIndex = 83
        Me.lbl_Convenio.Text = "CONVENIO"
        Me.lbl_Convenio.Visible = False
        '
        'lbl_Pessoa_Compradora
        '
        Me.lbl_Pessoa_Compradora.AutoSize = True
        Me.lbl_Pessoa_Compradora.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Pessoa_Compradora.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Pessoa_Compradora.Location = New System.Drawing.Point(14, 302)
        Me.lbl_Pessoa_Compradora.Name = "lbl_Pessoa_Compradora"
        Me.lbl_Pessoa_Compradora.Size = New System.Drawing.Size(187, 21)
        Me.lbl_Pessoa_Compradora.TabIndex = 63
        Me.lbl_Pessoa_Compradora.Text = "PESSOA COMPRADORA"
        Me.lbl_Pessoa_Compradora.Visible = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(909, 30)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "DADOS PARA FECHAMENTO DO CUPOM FISCAL"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lab_Cliente
        '
        Me.lab_Cliente.AutoSize = True
        Me.lab_Cliente.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Cliente.Location = New System.Drawing.Point(14, 39)
        Me.lab_Cliente.Name = "lab_Cliente"
        Me.lab_Cliente.Size = New System.Drawing.Size(73, 21)
        Me.lab_Cliente.TabIndex = 0
        Me.lab_Cliente.Text = "CLIENTE"
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(131, 135)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(98, 21)
        Me.lbl_Vendedor.TabIndex = 61
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'lab_Vendedor
        '
        Me.lab_Vendedor.AutoSize = True
        Me.lab_Vendedor.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Vendedor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Vendedor.Location = New System.Drawing.Point(14, 101)
        Me.lab_Vendedor.Name = "lab_Vendedor"
        Me.lab_Vendedor.Size = New System.Drawing.Size(98, 21)
        Me.lab_Vendedor.TabIndex = 60
        Me.lab_Vendedor.Text = "VENDEDOR"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Vendedor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Vendedor.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_Vendedor.Location = New System.Drawing.Point(14, 129)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(109, 29)
        Me.txt_Vendedor.TabIndex = 2
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cliente.Location = New System.Drawing.Point(131, 72)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(73, 21)
        Me.lbl_Cliente.TabIndex = 58
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'txt_Cliente
        '
        Me.txt_Cliente.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Cliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Cliente.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_Cliente.Location = New System.Drawing.Point(14, 67)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(109, 29)
        Me.txt_Cliente.TabIndex = 1
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(14, 233)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(132, 21)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "VALOR A PAGAR"
        '
        'lab_FormaPagamento
        '
        Me.lab_FormaPagamento.AutoSize = True
        Me.lab_FormaPagamento.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_FormaPagamento.ForeColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(35, Byte), Integer))
        Me.lab_FormaPagamento.Location = New System.Drawing.Point(14, 166)
        Me.lab_FormaPagamento.Name = "lab_FormaPagamento"
        Me.lab_FormaPagamento.Size = New System.Drawing.Size(194, 21)
        Me.lab_FormaPagamento.TabIndex = 45
        Me.lab_FormaPagamento.Text = "FORMA DE PAGAMENTO"
        '
        'txt_VlPagar
        '
        Me.txt_VlPagar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlPagar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlPagar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlPagar.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txt_VlPagar.Location = New System.Drawing.Point(14, 261)
        Me.txt_VlPagar.Name = "txt_VlPagar"
        Me.txt_VlPagar.Size = New System.Drawing.Size(190, 33)
        Me.txt_VlPagar.TabIndex = 5
        Me.txt_VlPagar.Text = "0,00"
        Me.txt_VlPagar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmb_FormaPagamento
        '
        Me.cmb_FormaPagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmb_FormaPagamento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FormaPagamento.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_FormaPagamento.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmb_FormaPagamento.FormattingEnabled = True
        Me.cmb_FormaPagamento.Items.AddRange(New Object() {"Cartão Visa", "Cartão Redecard", "Cartão Amex", "Cartão Tecban", "Cheque", "Cheque Tecban", "Dinheiro", "Ticket"})
        Me.cmb_FormaPagamento.Location = New System.Drawing.Point(14, 194)
        Me.cmb_FormaPagamento.Name = "cmb_FormaPagamento"
        Me.cmb_FormaPagamento.Size = New System.Drawing.Size(471, 29)
        Me.cmb_FormaPagamento.TabIndex = 4
        '
        'pnlNFPafSCAuxiliar
        '
        Me.pnlNFPafSCAuxiliar.Controls.Add(Me.txtSerieNotaAuxiliar)
        Me.pnlNFPafSCAuxiliar.Controls.Add(Me.cbxGerarNFPafSCAuxiliar)
        Me.pnlNFPafSCAuxiliar.Controls.Add(Me.Label9)
        Me.pnlNFPafSCAuxiliar.Controls.Add(Me.txtNumeroDocumentoAuxiliar)
        Me.pnlNFPafSCAuxiliar.Controls.Add(Me.Label10)
        Me.pnlNFPafSCAuxiliar.Location = New System.Drawing.Point(266, 412)
        Me.pnlNFPafSCAuxiliar.Name = "pnlNFPafSCAuxiliar"
        Me.pnlNFPafSCAuxiliar.Size = New System.Drawing.Size(247, 162)
        Me.pnlNFPafSCAuxiliar.TabIndex = 77
        Me.pnlNFPafSCAuxiliar.Visible = False
        '
        'txtSerieNotaAuxiliar
        '
        Me.txtSerieNotaAuxiliar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtSerieNotaAuxiliar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSerieNotaAuxiliar.Enabled = False
        Me.txtSerieNotaAuxiliar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerieNotaAuxiliar.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtSerieNotaAuxiliar.Location = New System.Drawing.Point(5, 32)
        Me.txtSerieNotaAuxiliar.Name = "txtSerieNotaAuxiliar"
        Me.txtSerieNotaAuxiliar.Size = New System.Drawing.Size(225, 33)
        Me.txtSerieNotaAuxiliar.TabIndex = 57
        Me.txtSerieNotaAuxiliar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cbxGerarNFPafSCAuxiliar
        '
        Me.cbxGerarNFPafSCAuxiliar.AutoSize = True
        Me.cbxGerarNFPafSCAuxiliar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cbxGerarNFPafSCAuxiliar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.cbxGerarNFPafSCAuxiliar.Location = New System.Drawing.Point(44, 136)
        Me.cbxGerarNFPafSCAuxiliar.Name = "cbxGerarNFPafSCAuxiliar"
        Me.cbxGerarNFPafSCAuxiliar.Size = New System.Drawing.Size(138, 21)
        Me.cbxGerarNFPafSCAuxiliar.TabIndex = 75
        Me.cbxGerarNFPafSCAuxiliar.Text = "[ SHIFT + N - NF ]"
        Me.cbxGerarNFPafSCAuxiliar.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(5, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 21)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "SÉRIE NOTA"
        '
        'txtNumeroDocumentoAuxiliar
        '
        Me.txtNumeroDocumentoAuxiliar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtNumeroDocumentoAuxiliar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroDocumentoAuxiliar.Enabled = False
        Me.txtNumeroDocumentoAuxiliar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroDocumentoAuxiliar.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtNumeroDocumentoAuxiliar.Location = New System.Drawing.Point(5, 95)
        Me.txtNumeroDocumentoAuxiliar.Name = "txtNumeroDocumentoAuxiliar"
        Me.txtNumeroDocumentoAuxiliar.Size = New System.Drawing.Size(225, 33)
        Me.txtNumeroDocumentoAuxiliar.TabIndex = 73
        Me.txtNumeroDocumentoAuxiliar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(5, 68)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(188, 21)
        Me.Label10.TabIndex = 74
        Me.Label10.Text = "NÚMERO DOCUMENTO"
        '
        'lblSucessoTransmissao
        '
        Me.lblSucessoTransmissao.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSucessoTransmissao.BackColor = System.Drawing.Color.Transparent
        Me.lblSucessoTransmissao.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSucessoTransmissao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblSucessoTransmissao.Location = New System.Drawing.Point(363, 531)
        Me.lblSucessoTransmissao.Name = "lblSucessoTransmissao"
        Me.lblSucessoTransmissao.Size = New System.Drawing.Size(537, 40)
        Me.lblSucessoTransmissao.TabIndex = 72
        Me.lblSucessoTransmissao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lab_VlTotal_Venda
        '
        Me.lab_VlTotal_Venda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lab_VlTotal_Venda.BackColor = System.Drawing.Color.Transparent
        Me.lab_VlTotal_Venda.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlTotal_Venda.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_VlTotal_Venda.Location = New System.Drawing.Point(459, 454)
        Me.lab_VlTotal_Venda.Name = "lab_VlTotal_Venda"
        Me.lab_VlTotal_Venda.Size = New System.Drawing.Size(311, 45)
        Me.lab_VlTotal_Venda.TabIndex = 71
        Me.lab_VlTotal_Venda.Text = "TOTAL A PAGAR"
        Me.lab_VlTotal_Venda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_VlTotal_Venda
        '
        Me.lbl_VlTotal_Venda.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VlTotal_Venda.BackColor = System.Drawing.Color.Transparent
        Me.lbl_VlTotal_Venda.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VlTotal_Venda.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_VlTotal_Venda.Location = New System.Drawing.Point(795, 453)
        Me.lbl_VlTotal_Venda.Name = "lbl_VlTotal_Venda"
        Me.lbl_VlTotal_Venda.Size = New System.Drawing.Size(378, 41)
        Me.lbl_VlTotal_Venda.TabIndex = 70
        Me.lbl_VlTotal_Venda.Text = "0,00"
        Me.lbl_VlTotal_Venda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_ECF_Somente_Consulta
        '
        Me.lbl_ECF_Somente_Consulta.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_ECF_Somente_Consulta.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ECF_Somente_Consulta.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ECF_Somente_Consulta.ForeColor = System.Drawing.Color.Red
        Me.lbl_ECF_Somente_Consulta.Location = New System.Drawing.Point(1043, 534)
        Me.lbl_ECF_Somente_Consulta.Name = "lbl_ECF_Somente_Consulta"
        Me.lbl_ECF_Somente_Consulta.Size = New System.Drawing.Size(130, 40)
        Me.lbl_ECF_Somente_Consulta.TabIndex = 68
        Me.lbl_ECF_Somente_Consulta.Text = "PAF-ECF"
        Me.lbl_ECF_Somente_Consulta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_ECF_Somente_Consulta.Visible = False
        '
        'pnl_Imagem_Produto
        '
        Me.pnl_Imagem_Produto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnl_Imagem_Produto.Controls.Add(Me.pb_Produto)
        Me.pnl_Imagem_Produto.Location = New System.Drawing.Point(14, 66)
        Me.pnl_Imagem_Produto.Name = "pnl_Imagem_Produto"
        Me.pnl_Imagem_Produto.Size = New System.Drawing.Size(244, 188)
        Me.pnl_Imagem_Produto.TabIndex = 67
        '
        'pb_Produto
        '
        Me.pb_Produto.BackColor = System.Drawing.SystemColors.Window
        Me.pb_Produto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pb_Produto.Location = New System.Drawing.Point(9, 7)
        Me.pb_Produto.Name = "pb_Produto"
        Me.pb_Produto.Size = New System.Drawing.Size(225, 174)
        Me.pb_Produto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_Produto.TabIndex = 57
        Me.pb_Produto.TabStop = False
        '
        'dgv_Produtos
        '
        Me.dgv_Produtos.AllowUserToDeleteRows = False
        Me.dgv_Produtos.AllowUserToResizeColumns = False
        Me.dgv_Produtos.AllowUserToResizeRows = False
        Me.dgv_Produtos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_Produtos.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_Produtos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgv_Produtos.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgv_Produtos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Produtos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ID, Me.CD_ITEM, Me.CD_MATERIAL, Me.CD_CODBARRA, Me.DS_MATERIAL, Me.DS_UNIDADE, Me.NR_SITTRIBUTARIA_ECF, Me.AL_ICMS, Me.NR_QUANTIDADE, Me.VL_UNITARIO, Me.VL_DESCONTO_ITEM, Me.VL_DESCONTO_RATEADO, Me.VL_ACRESCIMO_ITEM, Me.VL_ACRESCIMO_RATEADO, Me.VL_TOTAL_ITEM, Me.X_CANCELADO, Me.X_PROMOCAO})
        Me.dgv_Produtos.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Produtos.Location = New System.Drawing.Point(264, 65)
        Me.dgv_Produtos.MultiSelect = False
        Me.dgv_Produtos.Name = "dgv_Produtos"
        Me.dgv_Produtos.RowHeadersVisible = False
        Me.dgv_Produtos.RowHeadersWidth = 51
        Me.dgv_Produtos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Produtos.Size = New System.Drawing.Size(911, 344)
        Me.dgv_Produtos.TabIndex = 69
        '
        'CD_ID
        '
        Me.CD_ID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ID.DataPropertyName = "CD_ID"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ID.DefaultCellStyle = DataGridViewCellStyle1
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.MinimumWidth = 6
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 125
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = DataGridViewCellStyle2
        Me.CD_ITEM.HeaderText = "ITEM"
        Me.CD_ITEM.MinimumWidth = 6
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.Width = 50
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_MATERIAL.HeaderText = "CÓD."
        Me.CD_MATERIAL.MinimumWidth = 6
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        Me.CD_MATERIAL.Width = 60
        '
        'CD_CODBARRA
        '
        Me.CD_CODBARRA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CODBARRA.DataPropertyName = "CD_CODBARRA"
        Me.CD_CODBARRA.HeaderText = "BARRAS"
        Me.CD_CODBARRA.MinimumWidth = 6
        Me.CD_CODBARRA.Name = "CD_CODBARRA"
        Me.CD_CODBARRA.Width = 125
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL.HeaderText = "PRODUTO"
        Me.DS_MATERIAL.MinimumWidth = 6
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        '
        'DS_UNIDADE
        '
        Me.DS_UNIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UNIDADE.DataPropertyName = "DS_UNIDADE"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_UNIDADE.DefaultCellStyle = DataGridViewCellStyle4
        Me.DS_UNIDADE.HeaderText = "UN"
        Me.DS_UNIDADE.MinimumWidth = 6
        Me.DS_UNIDADE.Name = "DS_UNIDADE"
        Me.DS_UNIDADE.Width = 40
        '
        'NR_SITTRIBUTARIA_ECF
        '
        Me.NR_SITTRIBUTARIA_ECF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_SITTRIBUTARIA_ECF.DataPropertyName = "NR_SITTRIBUTARIA_ECF"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_SITTRIBUTARIA_ECF.DefaultCellStyle = DataGridViewCellStyle5
        Me.NR_SITTRIBUTARIA_ECF.HeaderText = "CST"
        Me.NR_SITTRIBUTARIA_ECF.MinimumWidth = 6
        Me.NR_SITTRIBUTARIA_ECF.Name = "NR_SITTRIBUTARIA_ECF"
        Me.NR_SITTRIBUTARIA_ECF.Width = 35
        '
        'AL_ICMS
        '
        Me.AL_ICMS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.AL_ICMS.DataPropertyName = "AL_ICMS"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.AL_ICMS.DefaultCellStyle = DataGridViewCellStyle6
        Me.AL_ICMS.HeaderText = "ALIQ."
        Me.AL_ICMS.MinimumWidth = 6
        Me.AL_ICMS.Name = "AL_ICMS"
        Me.AL_ICMS.Width = 40
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N3"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = DataGridViewCellStyle7
        Me.NR_QUANTIDADE.HeaderText = "QTDE."
        Me.NR_QUANTIDADE.MinimumWidth = 6
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        Me.NR_QUANTIDADE.Width = 85
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle8
        Me.VL_UNITARIO.HeaderText = "UNITÁRIO"
        Me.VL_UNITARIO.MinimumWidth = 6
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        Me.VL_UNITARIO.Width = 85
        '
        'VL_DESCONTO_ITEM
        '
        Me.VL_DESCONTO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_ITEM.DataPropertyName = "VL_DESCONTO_ITEM"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_DESCONTO_ITEM.DefaultCellStyle = DataGridViewCellStyle9
        Me.VL_DESCONTO_ITEM.HeaderText = "DESC. ITEM"
        Me.VL_DESCONTO_ITEM.MinimumWidth = 6
        Me.VL_DESCONTO_ITEM.Name = "VL_DESCONTO_ITEM"
        Me.VL_DESCONTO_ITEM.Width = 90
        '
        'VL_DESCONTO_RATEADO
        '
        Me.VL_DESCONTO_RATEADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_RATEADO.DataPropertyName = "VL_DESCONTO_RATEADO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_DESCONTO_RATEADO.DefaultCellStyle = DataGridViewCellStyle10
        Me.VL_DESCONTO_RATEADO.HeaderText = "DESC. RAT."
        Me.VL_DESCONTO_RATEADO.MinimumWidth = 6
        Me.VL_DESCONTO_RATEADO.Name = "VL_DESCONTO_RATEADO"
        Me.VL_DESCONTO_RATEADO.Visible = False
        Me.VL_DESCONTO_RATEADO.Width = 90
        '
        'VL_ACRESCIMO_ITEM
        '
        Me.VL_ACRESCIMO_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ACRESCIMO_ITEM.DataPropertyName = "VL_ACRESCIMO_ITEM"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ACRESCIMO_ITEM.DefaultCellStyle = DataGridViewCellStyle11
        Me.VL_ACRESCIMO_ITEM.HeaderText = "AC. ITEM"
        Me.VL_ACRESCIMO_ITEM.MinimumWidth = 6
        Me.VL_ACRESCIMO_ITEM.Name = "VL_ACRESCIMO_ITEM"
        Me.VL_ACRESCIMO_ITEM.Width = 80
        '
        'VL_ACRESCIMO_RATEADO
        '
        Me.VL_ACRESCIMO_RATEADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_ACRESCIMO_RATEADO.DataPropertyName = "VL_ACRESCIMO_RATEADO"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_ACRESCIMO_RATEADO.DefaultCellStyle = DataGridViewCellStyle12
        Me.VL_ACRESCIMO_RATEADO.HeaderText = "AC. RAT."
        Me.VL_ACRESCIMO_RATEADO.MinimumWidth = 6
        Me.VL_ACRESCIMO_RATEADO.Name = "VL_ACRESCIMO_RATEADO"
        Me.VL_ACRESCIMO_RATEADO.Visible = False
        Me.VL_ACRESCIMO_RATEADO.Width = 80
        '
        'VL_TOTAL_ITEM
        '
        Me.VL_TOTAL_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ITEM.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ITEM.DefaultCellStyle = DataGridViewCellStyle13
        Me.VL_TOTAL_ITEM.HeaderText = "VL. TOTAL"
        Me.VL_TOTAL_ITEM.MinimumWidth = 6
        Me.VL_TOTAL_ITEM.Name = "VL_TOTAL_ITEM"
        Me.VL_TOTAL_ITEM.Width = 110
        '
        'X_CANCELADO
        '
        Me.X_CANCELADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_CANCELADO.DataPropertyName = "X_CANCELADO"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.X_CANCELADO.DefaultCellStyle = DataGridViewCellStyle14
        Me.X_CANCELADO.HeaderText = "CANCELADO"
        Me.X_CANCELADO.MinimumWidth = 6
        Me.X_CANCELADO.Name = "X_CANCELADO"
        Me.X_CANCELADO.Width = 125
        '
        'X_PROMOCAO
        '
        Me.X_PROMOCAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_PROMOCAO.DataPropertyName = "X_PROMOCAO"
        Me.X_PROMOCAO.HeaderText = "PROMOCAO"
        Me.X_PROMOCAO.MinimumWidth = 6
        Me.X_PROMOCAO.Name = "X_PROMOCAO"
        Me.X_PROMOCAO.Visible = False
        Me.X_PROMOCAO.Width = 125
        '
        'tim_Balcanca
        '
        Me.tim_Balcanca.Interval = 50
        '
        'img_Menus
        '
        Me.img_Menus.ImageStream = CType(resources.GetObject("img_Menus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img_Menus.TransparentColor = System.Drawing.Color.Transparent
        Me.img_Menus.Images.SetKeyName(0, "Novo.ico")
        Me.img_Menus.Images.SetKeyName(1, "Editar.ico")
        Me.img_Menus.Images.SetKeyName(2, "excluir.ICO")
        Me.img_Menus.Images.SetKeyName(3, "pesquisar.ico")
        Me.img_Menus.Images.SetKeyName(4, "imprimir.ico")
        Me.img_Menus.Images.SetKeyName(5, "salvar.ico")
        Me.img_Menus.Images.SetKeyName(6, "undo.ico")
        Me.img_Menus.Images.SetKeyName(7, "help.ico")
        Me.img_Menus.Images.SetKeyName(8, "infotabela.ico")
        Me.img_Menus.Images.SetKeyName(9, "exit.ico")
        Me.img_Menus.Images.SetKeyName(10, "telasobretela.ico")
        Me.img_Menus.Images.SetKeyName(11, "geraparcelas.ico")
        Me.img_Menus.Images.SetKeyName(12, "Clientes.ico")
        Me.img_Menus.Images.SetKeyName(13, "planodecontas.ico")
        Me.img_Menus.Images.SetKeyName(14, "contatos.ico")
        Me.img_Menus.Images.SetKeyName(15, "historicofinanceiro.ico")
        Me.img_Menus.Images.SetKeyName(16, "titulos.ico")
        Me.img_Menus.Images.SetKeyName(17, "orcamento.ico")
        Me.img_Menus.Images.SetKeyName(18, "nota.ico")
        Me.img_Menus.Images.SetKeyName(19, "pedidos.ico")
        Me.img_Menus.Images.SetKeyName(20, "executar.ico")
        Me.img_Menus.Images.SetKeyName(21, "Nota.ico")
        Me.img_Menus.Images.SetKeyName(22, "CancelaNF.ico")
        Me.img_Menus.Images.SetKeyName(23, "Limpar.ico")
        Me.img_Menus.Images.SetKeyName(24, "NFe.jpg")
        Me.img_Menus.Images.SetKeyName(25, "Avancar.ico")
        Me.img_Menus.Images.SetKeyName(26, "Voltar.ico")
        Me.img_Menus.Images.SetKeyName(27, "web.ico")
        Me.img_Menus.Images.SetKeyName(28, "Duplicata.ico")
        Me.img_Menus.Images.SetKeyName(29, "Permissoes.ico")
        Me.img_Menus.Images.SetKeyName(30, "nf-e.jpg")
        Me.img_Menus.Images.SetKeyName(31, "Copiar.ico")
        Me.img_Menus.Images.SetKeyName(32, "Mensagens.ico")
        Me.img_Menus.Images.SetKeyName(33, "Contabilizacao.ico")
        Me.img_Menus.Images.SetKeyName(34, "CT-e.gif")
        Me.img_Menus.Images.SetKeyName(35, "CTe.jpg")
        Me.img_Menus.Images.SetKeyName(36, "Importar.ico")
        Me.img_Menus.Images.SetKeyName(37, "Manutencao.ico")
        Me.img_Menus.Images.SetKeyName(38, "BaixaColetiva.ico")
        Me.img_Menus.Images.SetKeyName(39, "Cheques.ico")
        Me.img_Menus.Images.SetKeyName(40, "Boleto.ico")
        Me.img_Menus.Images.SetKeyName(41, "xml.JPG")
        Me.img_Menus.Images.SetKeyName(42, "XML.png")
        Me.img_Menus.Images.SetKeyName(43, "NFSe.png")
        Me.img_Menus.Images.SetKeyName(44, "brasil.gif")
        Me.img_Menus.Images.SetKeyName(45, "unibanco.gif")
        Me.img_Menus.Images.SetKeyName(46, "bradesco.gif")
        Me.img_Menus.Images.SetKeyName(47, "caixa.gif")
        Me.img_Menus.Images.SetKeyName(48, "nossa caixa.gif")
        Me.img_Menus.Images.SetKeyName(49, "real.gif")
        Me.img_Menus.Images.SetKeyName(50, "santander.gif")
        Me.img_Menus.Images.SetKeyName(51, "sudameris.gif")
        Me.img_Menus.Images.SetKeyName(52, "Mascara IE.ico")
        Me.img_Menus.Images.SetKeyName(53, "detalhamento.jpg")
        Me.img_Menus.Images.SetKeyName(54, "servicos.gif")
        Me.img_Menus.Images.SetKeyName(55, "nfs-e.gif")
        Me.img_Menus.Images.SetKeyName(56, "nfs-e.png")
        Me.img_Menus.Images.SetKeyName(57, "Boleto.gif")
        Me.img_Menus.Images.SetKeyName(58, "Todos.jpg")
        Me.img_Menus.Images.SetKeyName(59, "receituario.ico")
        Me.img_Menus.Images.SetKeyName(60, "Importar.ico")
        Me.img_Menus.Images.SetKeyName(61, "Visualizar.gif")
        Me.img_Menus.Images.SetKeyName(62, "Permissoes_Excluir.jpg")
        Me.img_Menus.Images.SetKeyName(63, "Permissoes_Acesso.jpg")
        Me.img_Menus.Images.SetKeyName(64, "Permissoes_Add.jpg")
        Me.img_Menus.Images.SetKeyName(65, "Permissoes_Alterar.jpg")
        Me.img_Menus.Images.SetKeyName(66, "Permissoes_Limpar.jpg")
        Me.img_Menus.Images.SetKeyName(67, "Permissoes_Todos.jpg")
        Me.img_Menus.Images.SetKeyName(68, "Permissoes_Search.jpg")
        Me.img_Menus.Images.SetKeyName(69, "Desdobramento.png")
        Me.img_Menus.Images.SetKeyName(70, "Ajuste.png")
        Me.img_Menus.Images.SetKeyName(71, "Import.gif")
        Me.img_Menus.Images.SetKeyName(72, "Recalcula_Estoque.bmp")
        Me.img_Menus.Images.SetKeyName(73, "Clientes.png")
        Me.img_Menus.Images.SetKeyName(74, "Compras.gif")
        Me.img_Menus.Images.SetKeyName(75, "Vendas.gif")
        Me.img_Menus.Images.SetKeyName(76, "Fornecedor.jpg")
        Me.img_Menus.Images.SetKeyName(77, "Empresas.gif")
        Me.img_Menus.Images.SetKeyName(78, "Abrir.ico")
        Me.img_Menus.Images.SetKeyName(79, "Autorizar.jpg")
        Me.img_Menus.Images.SetKeyName(80, "ExecuteSQL.png")
        Me.img_Menus.Images.SetKeyName(81, "Reprovar.gif")
        Me.img_Menus.Images.SetKeyName(82, "SRF.gif")
        Me.img_Menus.Images.SetKeyName(83, "refresh.ico")
        Me.img_Menus.Images.SetKeyName(84, "Finalizar.ico")
        Me.img_Menus.Images.SetKeyName(85, "Mivorio.ico")
        Me.img_Menus.Images.SetKeyName(86, "make-money.gif")
        Me.img_Menus.Images.SetKeyName(87, "Agenda.gif")
        Me.img_Menus.Images.SetKeyName(88, "Empresa2.gif")
        Me.img_Menus.Images.SetKeyName(89, "Fornecedores1.gif")
        Me.img_Menus.Images.SetKeyName(90, "Clientes3.gif")
        Me.img_Menus.Images.SetKeyName(91, "Compras.gif")
        Me.img_Menus.Images.SetKeyName(92, "cte.gif")
        Me.img_Menus.Images.SetKeyName(93, "CTE_2.jpg")
        Me.img_Menus.Images.SetKeyName(94, "Grafico.png")
        Me.img_Menus.Images.SetKeyName(95, "Vendas.gif")
        Me.img_Menus.Images.SetKeyName(96, "log.ico")
        Me.img_Menus.Images.SetKeyName(97, "ferramentas_grande.png")
        Me.img_Menus.Images.SetKeyName(98, "PreCalculo.gif")
        Me.img_Menus.Images.SetKeyName(99, "Adiantamento.gif")
        Me.img_Menus.Images.SetKeyName(100, "Configurar_Campos.jpg")
        Me.img_Menus.Images.SetKeyName(101, "Voltar.gif")
        Me.img_Menus.Images.SetKeyName(102, "Consultar_Estoque.gif")
        Me.img_Menus.Images.SetKeyName(103, "Serasa.gif")
        Me.img_Menus.Images.SetKeyName(104, "Primeiro.png")
        Me.img_Menus.Images.SetKeyName(105, "Anterior.png")
        Me.img_Menus.Images.SetKeyName(106, "Proximo.png")
        Me.img_Menus.Images.SetKeyName(107, "Ultimo.png")
        Me.img_Menus.Images.SetKeyName(108, "TreeView.png")
        Me.img_Menus.Images.SetKeyName(109, "Page_Go.png")
        Me.img_Menus.Images.SetKeyName(110, "Refresh.png")
        Me.img_Menus.Images.SetKeyName(111, "Zoom.gif")
        Me.img_Menus.Images.SetKeyName(112, "Save.gif")
        Me.img_Menus.Images.SetKeyName(113, "Configurar_Colunas_Grid.gif")
        Me.img_Menus.Images.SetKeyName(114, "Orcamento.jpg")
        Me.img_Menus.Images.SetKeyName(115, "Ordem Servico.png")
        Me.img_Menus.Images.SetKeyName(116, "pedidos.png")
        Me.img_Menus.Images.SetKeyName(117, "Email.gif")
        Me.img_Menus.Images.SetKeyName(118, "Keyboard.gif")
        Me.img_Menus.Images.SetKeyName(119, "Multiplos.jpg")
        Me.img_Menus.Images.SetKeyName(120, "Barras.jpg")
        Me.img_Menus.Images.SetKeyName(121, "grupo.ico")
        Me.img_Menus.Images.SetKeyName(122, "CC-e.png")
        Me.img_Menus.Images.SetKeyName(123, "Habilita_Campos.png")
        Me.img_Menus.Images.SetKeyName(124, "Ocultar.png")
        Me.img_Menus.Images.SetKeyName(125, "Metodo.gif")
        Me.img_Menus.Images.SetKeyName(126, "Abrir_Cadastro.png")
        Me.img_Menus.Images.SetKeyName(127, "Excluir Todos.png")
        Me.img_Menus.Images.SetKeyName(128, "Symbol Expand Vertical.gif")
        '
        'tim_LeitorBalanca
        '
        Me.tim_LeitorBalanca.Interval = 500
        '
        'lbl_Produto
        '
        Me.lbl_Produto.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Produto.Font = New System.Drawing.Font("Segoe UI", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Produto.Location = New System.Drawing.Point(14, 10)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(1169, 50)
        Me.lbl_Produto.TabIndex = 33
        Me.lbl_Produto.Text = "DESCRIÇÃO DO PRODUTO"
        '
        'pnl_Descricao_Produto
        '
        Me.pnl_Descricao_Produto.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Descricao_Produto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnl_Descricao_Produto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Descricao_Produto.Controls.Add(Me.lbl_Produto)
        Me.pnl_Descricao_Produto.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Descricao_Produto.Location = New System.Drawing.Point(0, 576)
        Me.pnl_Descricao_Produto.Name = "pnl_Descricao_Produto"
        Me.pnl_Descricao_Produto.Size = New System.Drawing.Size(1188, 64)
        Me.pnl_Descricao_Produto.TabIndex = 68
        '
        'lbl_Cancelar_Cupom
        '
        Me.lbl_Cancelar_Cupom.AutoSize = True
        Me.lbl_Cancelar_Cupom.Font = New System.Drawing.Font("Segoe UI Semibold", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cancelar_Cupom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cancelar_Cupom.Location = New System.Drawing.Point(502, 6)
        Me.lbl_Cancelar_Cupom.Name = "lbl_Cancelar_Cupom"
        Me.lbl_Cancelar_Cupom.Size = New System.Drawing.Size(125, 13)
        Me.lbl_Cancelar_Cupom.TabIndex = 40
        Me.lbl_Cancelar_Cupom.Text = "F6 - CANCELAR CUPOM"
        '
        'lbl_Fechar_Venda
        '
        Me.lbl_Fechar_Venda.AutoSize = True
        Me.lbl_Fechar_Venda.Font = New System.Drawing.Font("Segoe UI Semibold", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Fechar_Venda.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Fechar_Venda.Location = New System.Drawing.Point(351, 6)
        Me.lbl_Fechar_Venda.Name = "lbl_Fechar_Venda"
        Me.lbl_Fechar_Venda.Size = New System.Drawing.Size(109, 13)
        Me.lbl_Fechar_Venda.TabIndex = 39
        Me.lbl_Fechar_Venda.Text = "F5 - FECHAR VENDA"
        '
        'lbl_Cancela_Item
        '
        Me.lbl_Cancela_Item.AutoSize = True
        Me.lbl_Cancela_Item.Font = New System.Drawing.Font("Segoe UI Semibold", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cancela_Item.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cancela_Item.Location = New System.Drawing.Point(198, 6)
        Me.lbl_Cancela_Item.Name = "lbl_Cancela_Item"
        Me.lbl_Cancela_Item.Size = New System.Drawing.Size(111, 13)
        Me.lbl_Cancela_Item.TabIndex = 38
        Me.lbl_Cancela_Item.Text = "F4 - CANCELAR ITEM"
        '
        'lbl_Altera_Quantidade
        '
        Me.lbl_Altera_Quantidade.AutoSize = True
        Me.lbl_Altera_Quantidade.Font = New System.Drawing.Font("Segoe UI Semibold", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Altera_Quantidade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Altera_Quantidade.Location = New System.Drawing.Point(11, 6)
        Me.lbl_Altera_Quantidade.Name = "lbl_Altera_Quantidade"
        Me.lbl_Altera_Quantidade.Size = New System.Drawing.Size(145, 13)
        Me.lbl_Altera_Quantidade.TabIndex = 37
        Me.lbl_Altera_Quantidade.Text = "F3 - ALTERAR QUANTIDADE"
        '
        'pnl_Funcoes
        '
        Me.pnl_Funcoes.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnl_Funcoes.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pnl_Funcoes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Funcoes.Controls.Add(Me.lbl_Altera_Quantidade)
        Me.pnl_Funcoes.Controls.Add(Me.lbl_Cancela_Item)
        Me.pnl_Funcoes.Controls.Add(Me.lbl_Fechar_Venda)
        Me.pnl_Funcoes.Controls.Add(Me.lbl_Cancelar_Cupom)
        Me.pnl_Funcoes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Funcoes.Location = New System.Drawing.Point(0, 640)
        Me.pnl_Funcoes.Name = "pnl_Funcoes"
        Me.pnl_Funcoes.Size = New System.Drawing.Size(1188, 28)
        Me.pnl_Funcoes.TabIndex = 62
        '
        'mnu_Programar_ECF_Flags_ECF
        '
        Me.mnu_Programar_ECF_Flags_ECF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Programar_ECF_Flags_Estado_ECF})
        Me.mnu_Programar_ECF_Flags_ECF.Name = "mnu_Programar_ECF_Flags_ECF"
        Me.mnu_Programar_ECF_Flags_ECF.Size = New System.Drawing.Size(276, 22)
        Me.mnu_Programar_ECF_Flags_ECF.Text = "Flags ECF"
        '
        'mnu_Programar_ECF_Flags_Estado_ECF
        '
        Me.mnu_Programar_ECF_Flags_Estado_ECF.Name = "mnu_Programar_ECF_Flags_Estado_ECF"
        Me.mnu_Programar_ECF_Flags_Estado_ECF.Size = New System.Drawing.Size(132, 22)
        Me.mnu_Programar_ECF_Flags_Estado_ECF.Text = "Estado ECF"
        '
        'img_Registro_Bloqueado
        '
        Me.img_Registro_Bloqueado.ImageStream = CType(resources.GetObject("img_Registro_Bloqueado.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img_Registro_Bloqueado.TransparentColor = System.Drawing.Color.Transparent
        Me.img_Registro_Bloqueado.Images.SetKeyName(0, "registro_novo.png")
        Me.img_Registro_Bloqueado.Images.SetKeyName(1, "registro_liberado.png")
        Me.img_Registro_Bloqueado.Images.SetKeyName(2, "registro_bloqueado.png")
        '
        'frm_Principal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1188, 723)
        Me.ContextMenuStrip = Me.mnu_Fiscal
        Me.Controls.Add(Me.pnl_Descricao_Produto)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.pnl_Funcoes)
        Me.Controls.Add(Me.sta_Menu_Adicional)
        Me.Controls.Add(Me.sta_Menu)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frm_Principal"
        Me.Text = "PDV - MIVORIO EMPRESARIAL"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.sta_Menu.ResumeLayout(False)
        Me.sta_Menu.PerformLayout()
        Me.sta_Menu_Adicional.ResumeLayout(False)
        Me.sta_Menu_Adicional.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnu_Fiscal.ResumeLayout(False)
        Me.pnl_Dados_Produto.ResumeLayout(False)
        Me.pnl_Dados_Produto.PerformLayout()
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Logo_Mivorio.ResumeLayout(False)
        Me.pnl_Logo_Mivorio.PerformLayout()
        CType(Me.pb_Logo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_Empresa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.pnl_Pagamento.ResumeLayout(False)
        Me.pnl_Pagamento.PerformLayout()
        Me.pnlNFPafSC.ResumeLayout(False)
        Me.pnlNFPafSC.PerformLayout()
        Me.pnlNFPafSCAuxiliar.ResumeLayout(False)
        Me.pnlNFPafSCAuxiliar.PerformLayout()
        Me.pnl_Imagem_Produto.ResumeLayout(False)
        CType(Me.pb_Produto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Produtos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Descricao_Produto.ResumeLayout(False)
        Me.pnl_Funcoes.ResumeLayout(False)
        Me.pnl_Funcoes.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
