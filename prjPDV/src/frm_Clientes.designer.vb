Imports nMivorio.TabOrder
Imports nMivorio.TabOrder.TabController
Imports Mivorio.Empresarial.Entities
Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Clientes))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_CadastroDoCliente = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_FichaCadastral = New System.Windows.Forms.ToolStripMenuItem()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Contas = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Historico = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Gerar_Contas_Clientes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Mascara_IE = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Importar_Doc = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Detalhamento = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Contatos = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_LimitesCreditoMovimentacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_AnaliseDeCredito = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_DadosAdicionais = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_HistoricoResumido = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Vendedores_Clientes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ClassificarEntidade = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_CondicoesEspeciaisDeVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Dependentes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_CarteirasAutorizadas = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Equipamentos_Autorizados = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Enderecos_Entrega = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_FormasDePagamento = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Servicos_Autorizados = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Pessoas_Autorizadas_Crediario = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Tabela_Preco_Filial = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Dados_Padroes_Empresa = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Localicacao_Mapa_OnLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Detalhamento_Comentarios = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_SRF = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Importar_Cadastro_Receita_Federal = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Importar_Cadastro_Sefaz_RS = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Agenda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.btn_Adiantamentos = New System.Windows.Forms.ToolStripButton()
        Me.btn_Serasa = New System.Windows.Forms.ToolStripDropDownButton()
        Me.btn_Serasa_Consulta_Sintese_Empresarial = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Serasa_Consulta_Simples = New System.Windows.Forms.ToolStripMenuItem()
        Me.btn_Serasa_Consulta_Pendencias = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_IE = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_NrCNPJ = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_Fantasia = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_CEP = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txt_Bairro = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_Complemento = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_CxPostal = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Letra = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txt_Numero = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_Endereco = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_Email = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txt_Site = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txt_Celular = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txt_Fax = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_Telefone = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_DDD = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_InscMunicipal = New System.Windows.Forms.TextBox()
        Me.lbl_Origem = New System.Windows.Forms.Label()
        Me.btn_Origem = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txt_Origem = New System.Windows.Forms.TextBox()
        Me.lbl_Regiao = New System.Windows.Forms.Label()
        Me.btn_Regiao = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txt_Regiao = New System.Windows.Forms.TextBox()
        Me.lbl_Cidade = New System.Windows.Forms.Label()
        Me.btn_Cidade = New System.Windows.Forms.Button()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_Cidade = New System.Windows.Forms.TextBox()
        Me.lbl_Atividade = New System.Windows.Forms.Label()
        Me.btn_Atividade = New System.Windows.Forms.Button()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txt_Atividade = New System.Windows.Forms.TextBox()
        Me.gb_PessoaFisica = New System.Windows.Forms.GroupBox()
        Me.txt_DtAniversario = New System.Windows.Forms.TextBox()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.txt_RG_DtEmissao = New System.Windows.Forms.TextBox()
        Me.Label = New System.Windows.Forms.Label()
        Me.txt_Bairro_Trabalho = New System.Windows.Forms.TextBox()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.txt_Complemento_Trabalho = New System.Windows.Forms.TextBox()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.txt_CEP_Trabalho = New System.Windows.Forms.TextBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.txt_DtAdmissao = New System.Windows.Forms.TextBox()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.txt_Estado_Civil = New System.Windows.Forms.TextBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.txt_RG_UF = New System.Windows.Forms.TextBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.txt_RG_Orgao_Expedidor = New System.Windows.Forms.TextBox()
        Me.txt_Tipo_Residencia = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.cmb_Enviar_SPC = New System.Windows.Forms.ComboBox()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.txt_Pessoa_Contato = New System.Windows.Forms.TextBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.txt_Telefone_Residencia = New System.Windows.Forms.TextBox()
        Me.txt_NrDDD_Residencia = New System.Windows.Forms.TextBox()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.txt_VlFinanciamento = New System.Windows.Forms.TextBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.txt_VlAluguel = New System.Windows.Forms.TextBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.txt_Emprego_Anterior = New System.Windows.Forms.TextBox()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.txt_Tempo_Residencia = New System.Windows.Forms.TextBox()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.txt_VlOutras_Rendas = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.txt_VlRenda_Familiar = New System.Windows.Forms.TextBox()
        Me.txt_VlSalario = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.txt_Telefone_Trabalho = New System.Windows.Forms.TextBox()
        Me.txt_DDD_Trabalho = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.lbl_Cidade_Trabalho = New System.Windows.Forms.Label()
        Me.btn_Cidade_Trabalho = New System.Windows.Forms.Button()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.txt_Cidade_Trabalho = New System.Windows.Forms.TextBox()
        Me.txt_Endereco_Trabalho = New System.Windows.Forms.TextBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txt_RG = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txt_Profissao = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.txt_Naturalidade = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_Escolaridade = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_EmpresaTrabalho = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txt_Mae = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_Pai = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txt_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_IE_Subs_Tributario = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_Suframa = New System.Windows.Forms.TextBox()
        Me.gb_DadosPadrao = New System.Windows.Forms.GroupBox()
        Me.Label145 = New System.Windows.Forms.Label()
        Me.txt_PrComissaoVendedor = New System.Windows.Forms.TextBox()
        Me.lbl_Vendedor_Indicador_Venda = New System.Windows.Forms.Label()
        Me.btn_Indicador_Venda = New System.Windows.Forms.Button()
        Me.Label139 = New System.Windows.Forms.Label()
        Me.txt_Vendedor_Indicador_Venda = New System.Windows.Forms.TextBox()
        Me.Label138 = New System.Windows.Forms.Label()
        Me.cmb_Permite_Gerar_Remessa_Boleto = New System.Windows.Forms.ComboBox()
        Me.Label134 = New System.Windows.Forms.Label()
        Me.txt_PrCota_Capital_Funrural = New System.Windows.Forms.TextBox()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto_Financeiro = New System.Windows.Forms.TextBox()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.cmb_Exibir_Historico_Movimentacao = New System.Windows.Forms.ComboBox()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.txt_NrDias_Desconto_Boleto = New System.Windows.Forms.TextBox()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.txt_PrDesconto_Boleto = New System.Windows.Forms.TextBox()
        Me.lab_NrProtesto = New System.Windows.Forms.Label()
        Me.txt_NrProtesto = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txt_PrJuros = New System.Windows.Forms.TextBox()
        Me.txt_PrMulta = New System.Windows.Forms.TextBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.lbl_Moeda = New System.Windows.Forms.Label()
        Me.btn_Moeda = New System.Windows.Forms.Button()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.txt_Moeda = New System.Windows.Forms.TextBox()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.lbl_Transportador = New System.Windows.Forms.Label()
        Me.btn_Transportador = New System.Windows.Forms.Button()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txt_Transportador = New System.Windows.Forms.TextBox()
        Me.lbl_Tabela_Preco = New System.Windows.Forms.Label()
        Me.btn_Tabela_Preco = New System.Windows.Forms.Button()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txt_Tabela_Preco = New System.Windows.Forms.TextBox()
        Me.lbl_Forma_Pagamento = New System.Windows.Forms.Label()
        Me.btn_Forma_Pagamento = New System.Windows.Forms.Button()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txt_Forma_Pagamento = New System.Windows.Forms.TextBox()
        Me.lbl_Carteira = New System.Windows.Forms.Label()
        Me.btn_Carteira = New System.Windows.Forms.Button()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txt_Carteira = New System.Windows.Forms.TextBox()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.btn_Vendedor = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.lbl_Convenio = New System.Windows.Forms.Label()
        Me.btn_Convenio = New System.Windows.Forms.Button()
        Me.Label146 = New System.Windows.Forms.Label()
        Me.txt_Convenio = New System.Windows.Forms.TextBox()
        Me.gb_Retencoes = New System.Windows.Forms.GroupBox()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.cmb_Retem_PIS = New System.Windows.Forms.ComboBox()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.cmb_Retem_CSLL = New System.Windows.Forms.ComboBox()
        Me.cmb_Retem_Cofins = New System.Windows.Forms.ComboBox()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.cmb_Desconta_RetencaoNF = New System.Windows.Forms.ComboBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.cmb_Retem_ISS = New System.Windows.Forms.ComboBox()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.cmb_Retem_IRRF = New System.Windows.Forms.ComboBox()
        Me.cmb_Retem_INSS = New System.Windows.Forms.ComboBox()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.txt_NrDiasLibera_Venda = New System.Windows.Forms.TextBox()
        Me.cmb_Entidade_Publica = New System.Windows.Forms.ComboBox()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.txt_NrSequencial = New System.Windows.Forms.TextBox()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.cmb_Ativo = New System.Windows.Forms.ComboBox()
        Me.cmb_Vender_Preco_Custo_Medio = New System.Windows.Forms.ComboBox()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.txt_NrRegistro_Junta = New System.Windows.Forms.TextBox()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.txt_DtRegistro_Junta = New System.Windows.Forms.TextBox()
        Me.gb_Conjuge = New System.Windows.Forms.GroupBox()
        Me.txt_CPF_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.txt_DtNascimento_Conjuge = New System.Windows.Forms.TextBox()
        Me.txt_Profissao_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.txt_Empresa_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.txt_Endereco_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.txt_Bairro_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.txt_Complemento_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.txt_Cidade_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.btn_Cidade_Trabalho_Conjuge = New System.Windows.Forms.Button()
        Me.lbl_Cidade_Trabalho_Conjuge = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.txt_CEP_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.txt_DtAdmissao_Conjuge = New System.Windows.Forms.TextBox()
        Me.txt_RG_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.txt_VlSalario_Conjuge = New System.Windows.Forms.TextBox()
        Me.txt_NrDDD_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.txt_Telefone_Trabalho_Conjuge = New System.Windows.Forms.TextBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.txt_Email_Conjuge = New System.Windows.Forms.TextBox()
        Me.lkb_Consulta_Site_Simples_Nacional = New System.Windows.Forms.LinkLabel()
        Me.cmb_Tributacao = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_DDD_Celular = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_DDD_Fax = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.txt_IEProdutor_Rural = New System.Windows.Forms.TextBox()
        Me.lab_IEProdutor_Rural = New System.Windows.Forms.Label()
        Me.cmb_IsentoPISCOFINS = New System.Windows.Forms.ComboBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.cmb_IsentoICMS = New System.Windows.Forms.ComboBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.cmb_ExigeOC = New System.Windows.Forms.ComboBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.cmb_Produtor = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txt_Email_Ordem_Compra = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.txt_OBS_NF = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.cmb_Enviar_Boleto_PDF = New System.Windows.Forms.ComboBox()
        Me.cmb_Enviar_Danfe_PDF = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.txt_Comentarios = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.gb_Endereco_Entrega = New System.Windows.Forms.GroupBox()
        Me.lkb_Endereco_Entrega = New System.Windows.Forms.LinkLabel()
        Me.lbl_Cidade_Entrega = New System.Windows.Forms.Label()
        Me.btn_Cidade_Entrega = New System.Windows.Forms.Button()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.txt_Cidade_Entrega = New System.Windows.Forms.TextBox()
        Me.txt_CEP_Entrega = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.txt_Endereco_Entrega = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.txt_Numero_Entrega = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.txt_Letra_Entrega = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.txt_CxPostal_Entrega = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txt_Complemento_Entrega = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txt_Bairro_Entrega = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.lbl_Grupo = New System.Windows.Forms.Label()
        Me.btn_Grupo = New System.Windows.Forms.Button()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.txt_Grupo = New System.Windows.Forms.TextBox()
        Me.lbl_Classificacao = New System.Windows.Forms.Label()
        Me.btn_Classificacao = New System.Windows.Forms.Button()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.txt_Classificacao = New System.Windows.Forms.TextBox()
        Me.lbl_Tipo = New System.Windows.Forms.Label()
        Me.btn_Tipo = New System.Windows.Forms.Button()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txt_Tipo = New System.Windows.Forms.TextBox()
        Me.cmb_FaturamentoBloqueado = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txt_Contato = New System.Windows.Forms.TextBox()
        Me.txt_NrMelhor_Dia = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.gb_EnderecoCobranca = New System.Windows.Forms.GroupBox()
        Me.lkb_EnderecoCobranca = New System.Windows.Forms.LinkLabel()
        Me.lbl_Cidade_Cobranca = New System.Windows.Forms.Label()
        Me.btn_Cidade_Cobranca = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txt_Cidade_Cobranca = New System.Windows.Forms.TextBox()
        Me.txt_CEP_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txt_Endereco_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txt_Numero_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txt_Letra_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txt_CxPostal_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txt_Complemento_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txt_Bairro_Cobranca = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.pnl_Cabecalho = New System.Windows.Forms.Panel()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Panel58 = New System.Windows.Forms.Panel()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.pnl_Convenio = New System.Windows.Forms.Panel()
        Me.gb_Convenio = New System.Windows.Forms.GroupBox()
        Me.ed_Vl_Credito_Utilizado = New System.Windows.Forms.TextBox()
        Me.Label163 = New System.Windows.Forms.Label()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.txt_DtLimite_Credito = New System.Windows.Forms.TextBox()
        Me.txt_Empresa_Convenio = New System.Windows.Forms.TextBox()
        Me.Label153 = New System.Windows.Forms.Label()
        Me.btn_Empresa_Convenio = New System.Windows.Forms.Button()
        Me.lbl_Empresa_Convenio = New System.Windows.Forms.Label()
        Me.txt_VlLimite_Credito = New System.Windows.Forms.TextBox()
        Me.Label160 = New System.Windows.Forms.Label()
        Me.pnl_Dados_Padrao = New System.Windows.Forms.Panel()
        Me.Panel55 = New System.Windows.Forms.Panel()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.txt_NrRegistro_Internacional = New System.Windows.Forms.TextBox()
        Me.Label144 = New System.Windows.Forms.Label()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.gb_Email = New System.Windows.Forms.GroupBox()
        Me.Label143 = New System.Windows.Forms.Label()
        Me.txt_Email_Boletos = New System.Windows.Forms.TextBox()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.txt_Email_Pedidos = New System.Windows.Forms.TextBox()
        Me.Label141 = New System.Windows.Forms.Label()
        Me.txt_Email_Orcamentos = New System.Windows.Forms.TextBox()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.txt_DtAbertura = New System.Windows.Forms.TextBox()
        Me.Label136 = New System.Windows.Forms.Label()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.txt_NrPeriodicidade_Compras = New System.Windows.Forms.TextBox()
        Me.Label140 = New System.Windows.Forms.Label()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.txt_NrDias_Validade_Orcamento = New System.Windows.Forms.TextBox()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.cmb_ContruinteICMSRegimeEspecial = New System.Windows.Forms.ComboBox()
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btn_Validar = New System.Windows.Forms.Button()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lay_Produto = New System.Windows.Forms.Panel()
        Me.bar_Menu.SuspendLayout()
        Me.gb_PessoaFisica.SuspendLayout()
        Me.gb_DadosPadrao.SuspendLayout()
        Me.gb_Retencoes.SuspendLayout()
        Me.gb_Conjuge.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gb_Endereco_Entrega.SuspendLayout()
        Me.gb_EnderecoCobranca.SuspendLayout()
        Me.pnl_Cabecalho.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.Panel58.SuspendLayout()
        Me.Panel57.SuspendLayout()
        Me.pnl_Convenio.SuspendLayout()
        Me.gb_Convenio.SuspendLayout()
        Me.pnl_Dados_Padrao.SuspendLayout()
        Me.Panel55.SuspendLayout()
        Me.Panel54.SuspendLayout()
        Me.Panel53.SuspendLayout()
        Me.Panel52.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel46.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.gb_Email.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.Panel40.SuspendLayout()
        Me.Panel39.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel33.SuspendLayout()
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
        Me.Panel20.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel18.SuspendLayout()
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
        Me.SuspendLayout()
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Contas, Me.ToolStripSeparator2, Me.btn_Historico, Me.ToolStripSeparator3, Me.btn_Gerar_Contas_Clientes, Me.ToolStripSeparator4, Me.btn_Mascara_IE, Me.ToolStripSeparator5, Me.btn_Importar_Doc, Me.ToolStripSeparator6, Me.btn_Detalhamento, Me.btn_SRF, Me.btn_Agenda, Me.btn_Historico_Alteracoes, Me.btn_Adiantamentos, Me.btn_Serasa})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1245, 25)
        Me.bar_Menu.TabIndex = 0
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_CadastroDoCliente, Me.btn_FichaCadastral})
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(29, 22)
        Me.btn_CadastroDoCliente.Name = "btn_CadastroDoCliente"
        Me.btn_CadastroDoCliente.Size = New System.Drawing.Size(178, 22)
        Me.btn_CadastroDoCliente.Text = "Cadastro do Cliente"
        Me.btn_FichaCadastral.Name = "btn_FichaCadastral"
        Me.btn_FichaCadastral.Size = New System.Drawing.Size(178, 22)
        Me.btn_FichaCadastral.Text = "Ficha Cadastral"
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        Me.btn_Contas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Contas.Enabled = False
        Me.btn_Contas.Image = CType(resources.GetObject("btn_Contas.Image"), System.Drawing.Image)
        Me.btn_Contas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Contas.Name = "btn_Contas"
        Me.btn_Contas.Size = New System.Drawing.Size(23, 22)
        Me.btn_Contas.ToolTipText = "Consulta Contas Contábeis"
        Me.btn_Contas.Visible = False
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator2.Visible = False
        Me.btn_Historico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico.Enabled = False
        Me.btn_Historico.Image = CType(resources.GetObject("btn_Historico.Image"), System.Drawing.Image)
        Me.btn_Historico.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico.Name = "btn_Historico"
        Me.btn_Historico.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico.ToolTipText = "Consulta Histórico do Cliente Atual"
        Me.btn_Historico.Visible = False
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator3.Visible = False
        Me.btn_Gerar_Contas_Clientes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Gerar_Contas_Clientes.Enabled = False
        Me.btn_Gerar_Contas_Clientes.Image = CType(resources.GetObject("btn_Gerar_Contas_Clientes.Image"), System.Drawing.Image)
        Me.btn_Gerar_Contas_Clientes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Gerar_Contas_Clientes.Name = "btn_Gerar_Contas_Clientes"
        Me.btn_Gerar_Contas_Clientes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Gerar_Contas_Clientes.ToolTipText = "Gerar Contas Contabeis de TODOS os clientes"
        Me.btn_Gerar_Contas_Clientes.Visible = False
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator4.Visible = False
        Me.btn_Mascara_IE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Mascara_IE.Enabled = False
        Me.btn_Mascara_IE.Image = CType(resources.GetObject("btn_Mascara_IE.Image"), System.Drawing.Image)
        Me.btn_Mascara_IE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Mascara_IE.Name = "btn_Mascara_IE"
        Me.btn_Mascara_IE.Size = New System.Drawing.Size(23, 22)
        Me.btn_Mascara_IE.ToolTipText = "Formatar Mascaras IE"
        Me.btn_Mascara_IE.Visible = False
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator5.Visible = False
        Me.btn_Importar_Doc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Doc.Image = CType(resources.GetObject("btn_Importar_Doc.Image"), System.Drawing.Image)
        Me.btn_Importar_Doc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Doc.Name = "btn_Importar_Doc"
        Me.btn_Importar_Doc.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Doc.ToolTipText = "Importar / Scanear Documentos"
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        Me.btn_Detalhamento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Detalhamento.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Contatos, Me.btn_LimitesCreditoMovimentacao, Me.btn_AnaliseDeCredito, Me.btn_DadosAdicionais, Me.ToolStripMenuItem1, Me.btn_HistoricoResumido, Me.btn_Vendedores_Clientes, Me.ToolStripMenuItem2, Me.btn_ClassificarEntidade, Me.btn_CondicoesEspeciaisDeVenda, Me.btn_Dependentes, Me.ToolStripMenuItem3, Me.btn_CarteirasAutorizadas, Me.btn_Equipamentos_Autorizados, Me.btn_Enderecos_Entrega, Me.btn_FormasDePagamento, Me.btn_Servicos_Autorizados, Me.btn_Pessoas_Autorizadas_Crediario, Me.btn_Tabela_Preco_Filial, Me.ToolStripMenuItem4, Me.btn_Dados_Padroes_Empresa, Me.btn_Localicacao_Mapa_OnLine, Me.btn_Detalhamento_Comentarios})
        Me.btn_Detalhamento.Image = CType(resources.GetObject("btn_Detalhamento.Image"), System.Drawing.Image)
        Me.btn_Detalhamento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Detalhamento.Name = "btn_Detalhamento"
        Me.btn_Detalhamento.Size = New System.Drawing.Size(29, 22)
        Me.btn_Contatos.Name = "btn_Contatos"
        Me.btn_Contatos.Size = New System.Drawing.Size(258, 22)
        Me.btn_Contatos.Text = "Contatos"
        Me.btn_LimitesCreditoMovimentacao.Name = "btn_LimitesCreditoMovimentacao"
        Me.btn_LimitesCreditoMovimentacao.Size = New System.Drawing.Size(258, 22)
        Me.btn_LimitesCreditoMovimentacao.Text = "Limites Crédito Movimentação"
        Me.btn_LimitesCreditoMovimentacao.Visible = False
        Me.btn_AnaliseDeCredito.Name = "btn_AnaliseDeCredito"
        Me.btn_AnaliseDeCredito.Size = New System.Drawing.Size(258, 22)
        Me.btn_AnaliseDeCredito.Text = "Análise de Crédito"
        Me.btn_DadosAdicionais.Enabled = False
        Me.btn_DadosAdicionais.Name = "btn_DadosAdicionais"
        Me.btn_DadosAdicionais.Size = New System.Drawing.Size(258, 22)
        Me.btn_DadosAdicionais.Text = "Dados Adicionais"
        Me.btn_DadosAdicionais.Visible = False
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(255, 6)
        Me.btn_HistoricoResumido.Name = "btn_HistoricoResumido"
        Me.btn_HistoricoResumido.Size = New System.Drawing.Size(258, 22)
        Me.btn_HistoricoResumido.Text = "Histórico Resumido"
        Me.btn_Vendedores_Clientes.Enabled = False
        Me.btn_Vendedores_Clientes.Name = "btn_Vendedores_Clientes"
        Me.btn_Vendedores_Clientes.Size = New System.Drawing.Size(258, 22)
        Me.btn_Vendedores_Clientes.Text = "Vendedores"
        Me.btn_Vendedores_Clientes.Visible = False
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(255, 6)
        Me.btn_ClassificarEntidade.Enabled = False
        Me.btn_ClassificarEntidade.Name = "btn_ClassificarEntidade"
        Me.btn_ClassificarEntidade.Size = New System.Drawing.Size(258, 22)
        Me.btn_ClassificarEntidade.Text = "Classificar Entidade"
        Me.btn_ClassificarEntidade.Visible = False
        Me.btn_CondicoesEspeciaisDeVenda.Enabled = False
        Me.btn_CondicoesEspeciaisDeVenda.Name = "btn_CondicoesEspeciaisDeVenda"
        Me.btn_CondicoesEspeciaisDeVenda.Size = New System.Drawing.Size(258, 22)
        Me.btn_CondicoesEspeciaisDeVenda.Text = "Condições Especiais de Venda"
        Me.btn_CondicoesEspeciaisDeVenda.Visible = False
        Me.btn_Dependentes.Enabled = False
        Me.btn_Dependentes.Name = "btn_Dependentes"
        Me.btn_Dependentes.Size = New System.Drawing.Size(258, 22)
        Me.btn_Dependentes.Text = "Dependentes"
        Me.btn_Dependentes.Visible = False
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(255, 6)
        Me.ToolStripMenuItem3.Visible = False
        Me.btn_CarteirasAutorizadas.Enabled = False
        Me.btn_CarteirasAutorizadas.Name = "btn_CarteirasAutorizadas"
        Me.btn_CarteirasAutorizadas.Size = New System.Drawing.Size(258, 22)
        Me.btn_CarteirasAutorizadas.Text = "Carteiras Autorizadas"
        Me.btn_CarteirasAutorizadas.Visible = False
        Me.btn_Equipamentos_Autorizados.Enabled = False
        Me.btn_Equipamentos_Autorizados.Name = "btn_Equipamentos_Autorizados"
        Me.btn_Equipamentos_Autorizados.Size = New System.Drawing.Size(258, 22)
        Me.btn_Equipamentos_Autorizados.Text = "Equipamentos Autorizados"
        Me.btn_Equipamentos_Autorizados.Visible = False
        Me.btn_Enderecos_Entrega.Enabled = False
        Me.btn_Enderecos_Entrega.Name = "btn_Enderecos_Entrega"
        Me.btn_Enderecos_Entrega.Size = New System.Drawing.Size(258, 22)
        Me.btn_Enderecos_Entrega.Text = "Endereços de Entrega"
        Me.btn_Enderecos_Entrega.Visible = False
        Me.btn_FormasDePagamento.Enabled = False
        Me.btn_FormasDePagamento.Name = "btn_FormasDePagamento"
        Me.btn_FormasDePagamento.Size = New System.Drawing.Size(258, 22)
        Me.btn_FormasDePagamento.Text = "Formas de Pagamento Autorizadas"
        Me.btn_FormasDePagamento.Visible = False
        Me.btn_Servicos_Autorizados.Enabled = False
        Me.btn_Servicos_Autorizados.Name = "btn_Servicos_Autorizados"
        Me.btn_Servicos_Autorizados.Size = New System.Drawing.Size(258, 22)
        Me.btn_Servicos_Autorizados.Text = "Serviços Autorizados"
        Me.btn_Servicos_Autorizados.Visible = False
        Me.btn_Pessoas_Autorizadas_Crediario.Name = "btn_Pessoas_Autorizadas_Crediario"
        Me.btn_Pessoas_Autorizadas_Crediario.Size = New System.Drawing.Size(258, 22)
        Me.btn_Pessoas_Autorizadas_Crediario.Text = "Pessoas Autorizadas - Compras"
        Me.btn_Tabela_Preco_Filial.Enabled = False
        Me.btn_Tabela_Preco_Filial.Name = "btn_Tabela_Preco_Filial"
        Me.btn_Tabela_Preco_Filial.Size = New System.Drawing.Size(258, 22)
        Me.btn_Tabela_Preco_Filial.Text = "Tabela de Preço por Filial"
        Me.btn_Tabela_Preco_Filial.Visible = False
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(255, 6)
        Me.btn_Dados_Padroes_Empresa.Enabled = False
        Me.btn_Dados_Padroes_Empresa.Name = "btn_Dados_Padroes_Empresa"
        Me.btn_Dados_Padroes_Empresa.Size = New System.Drawing.Size(258, 22)
        Me.btn_Dados_Padroes_Empresa.Text = "Dados Padrões - Por Empresa"
        Me.btn_Dados_Padroes_Empresa.Visible = False
        Me.btn_Localicacao_Mapa_OnLine.Enabled = False
        Me.btn_Localicacao_Mapa_OnLine.Name = "btn_Localicacao_Mapa_OnLine"
        Me.btn_Localicacao_Mapa_OnLine.Size = New System.Drawing.Size(258, 22)
        Me.btn_Localicacao_Mapa_OnLine.Text = "Localização - Mapa OnLine"
        Me.btn_Localicacao_Mapa_OnLine.Visible = False
        Me.btn_Detalhamento_Comentarios.Name = "btn_Detalhamento_Comentarios"
        Me.btn_Detalhamento_Comentarios.Size = New System.Drawing.Size(258, 22)
        Me.btn_Detalhamento_Comentarios.Text = "Comentários"
        Me.btn_SRF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_SRF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Importar_Cadastro_Receita_Federal, Me.btn_Importar_Cadastro_Sefaz_RS})
        Me.btn_SRF.Image = CType(resources.GetObject("btn_SRF.Image"), System.Drawing.Image)
        Me.btn_SRF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_SRF.Name = "btn_SRF"
        Me.btn_SRF.Size = New System.Drawing.Size(29, 22)
        Me.btn_Importar_Cadastro_Receita_Federal.Name = "btn_Importar_Cadastro_Receita_Federal"
        Me.btn_Importar_Cadastro_Receita_Federal.Size = New System.Drawing.Size(159, 22)
        Me.btn_Importar_Cadastro_Receita_Federal.Text = "Receita Federal"
        Me.btn_Importar_Cadastro_Sefaz_RS.Name = "btn_Importar_Cadastro_Sefaz_RS"
        Me.btn_Importar_Cadastro_Sefaz_RS.Size = New System.Drawing.Size(159, 22)
        Me.btn_Importar_Cadastro_Sefaz_RS.Text = "Receita Estadual"
        Me.btn_Agenda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Agenda.Enabled = False
        Me.btn_Agenda.Image = CType(resources.GetObject("btn_Agenda.Image"), System.Drawing.Image)
        Me.btn_Agenda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Agenda.Name = "btn_Agenda"
        Me.btn_Agenda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Agenda.Text = "Agenda de Compromissos"
        Me.btn_Agenda.Visible = False
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Enabled = False
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        Me.btn_Historico_Alteracoes.Visible = False
        Me.btn_Adiantamentos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Adiantamentos.Image = CType(resources.GetObject("btn_Adiantamentos.Image"), System.Drawing.Image)
        Me.btn_Adiantamentos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Adiantamentos.Name = "btn_Adiantamentos"
        Me.btn_Adiantamentos.Size = New System.Drawing.Size(23, 22)
        Me.btn_Adiantamentos.ToolTipText = "Consulta Adiantamentos"
        Me.btn_Serasa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Serasa.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Serasa_Consulta_Sintese_Empresarial, Me.btn_Serasa_Consulta_Simples, Me.btn_Serasa_Consulta_Pendencias})
        Me.btn_Serasa.Image = CType(resources.GetObject("btn_Serasa.Image"), System.Drawing.Image)
        Me.btn_Serasa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Serasa.Name = "btn_Serasa"
        Me.btn_Serasa.Size = New System.Drawing.Size(29, 22)
        Me.btn_Serasa_Consulta_Sintese_Empresarial.Name = "btn_Serasa_Consulta_Sintese_Empresarial"
        Me.btn_Serasa_Consulta_Sintese_Empresarial.Size = New System.Drawing.Size(271, 22)
        Me.btn_Serasa_Consulta_Sintese_Empresarial.Text = "Consulta - Importar Dados Cadastrais"
        Me.btn_Serasa_Consulta_Simples.Name = "btn_Serasa_Consulta_Simples"
        Me.btn_Serasa_Consulta_Simples.Size = New System.Drawing.Size(271, 22)
        Me.btn_Serasa_Consulta_Simples.Text = "Consulta - Simples (NADA CONSTA)"
        Me.btn_Serasa_Consulta_Pendencias.Name = "btn_Serasa_Consulta_Pendencias"
        Me.btn_Serasa_Consulta_Pendencias.Size = New System.Drawing.Size(271, 22)
        Me.btn_Serasa_Consulta_Pendencias.Text = "Consulta Pendências"
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(117, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Código"
        Me.txt_IE.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_IE.Location = New System.Drawing.Point(181, 3)
        Me.txt_IE.MaxLength = 25
        Me.txt_IE.Name = "txt_IE"
        Me.txt_IE.Size = New System.Drawing.Size(158, 21)
        Me.txt_IE.TabIndex = 9
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(55, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Inscrição Estadual"
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(246, 27)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 2
        Me.lbl_Cod.Text = "00000"
        Me.lbl_Cod.Visible = False
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(102, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "CNPJ/CPF"
        Me.txt_NrCNPJ.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrCNPJ.Location = New System.Drawing.Point(179, 95)
        Me.txt_NrCNPJ.MaxLength = 14
        Me.txt_NrCNPJ.Name = "txt_NrCNPJ"
        Me.txt_NrCNPJ.Size = New System.Drawing.Size(116, 21)
        Me.txt_NrCNPJ.TabIndex = 5
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(84, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Razão Social"
        Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Entidade.Location = New System.Drawing.Point(179, 47)
        Me.txt_Entidade.MaxLength = 100
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(532, 21)
        Me.txt_Entidade.TabIndex = 3
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(72, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Nome Fantasia"
        Me.txt_Fantasia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Fantasia.Location = New System.Drawing.Point(179, 71)
        Me.txt_Fantasia.MaxLength = 100
        Me.txt_Fantasia.Name = "txt_Fantasia"
        Me.txt_Fantasia.Size = New System.Drawing.Size(532, 21)
        Me.txt_Fantasia.TabIndex = 4
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(138, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(27, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "CEP"
        Me.txt_CEP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CEP.Location = New System.Drawing.Point(181, 3)
        Me.txt_CEP.MaxLength = 8
        Me.txt_CEP.Name = "txt_CEP"
        Me.txt_CEP.Size = New System.Drawing.Size(60, 21)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()
    End Sub

End Class
