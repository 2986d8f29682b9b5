' Holds the installation-wide settings. One class is read from SEL_CONFIGURACOES_PADRAO_SISTEMA;
' its Boolean X_ columns are on/off switches and its NR_ columns are numeric codes. A
' customisation entity stores the reseller code ciphered and deciphers it on demand, and an enum
' tells which program logs in. The settings class declares no Key, unlike the other mapped classes
' here.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.Padroes

    ''' <summary>The system-wide default settings (DBO.SEL_CONFIGURACOES_PADRAO_SISTEMA).</summary>
    <Table("SEL_CONFIGURACOES_PADRAO_SISTEMA", Schema:="DBO")>
    Public Class ConfiguracoesPadraoSistema
        ''' <summary>
        ''' Every X_ column here maps to a non-nullable Boolean and every NR_ column to a Long or
        ''' Integer, so each setting is a value-typed property with no Nothing state.
        ''' </summary>
        <Column("X_USA_ATALHO_MENU")> Public Property UsarAtalhoMenu As Boolean
        <Column("NR_FORMATO_LETRAS")> Public Property FormatoLetras As Long
        <Column("X_NOVO_REGISTRO_GRAVAR_DETALHAMENTO")> Public Property NovoRegistroGravarDetalhamento As Boolean
        ''' <summary>
        ''' The general switch and the entries switch are separate columns, and this class does not
        ''' fall back from one to the other.
        ''' </summary>
        <Column("X_PERMITIR_ITEM_DUPLICADO")> Public Property PermitirItemDuplicado As Boolean
        <Column("X_PERMITIR_ITEM_DUPLICADO_ENTRADAS")> Public Property PermitirItemDuplicadoEntradas As Boolean
        <Column("X_BLOQUEAR_DESCONTO_CABECALHO_ITEM")> Public Property BloquearDescontoCabecalhoitem As Boolean
        <Column("X_ZERAR_DECONTO_ITEM")> Public Property ZerarDescontoItem As Boolean
        <Column("X_EXIBIR_ADIANTAMENTO_TODAS_FILIAIS")> Public Property ExibirAdiantamentoTodasFiliais As Boolean
        <Column("X_UTILIZAR_DESCONTO_QUANTIDADE")> Public Property UtilizarDescontoQuantidade As Boolean
        <Column("X_BLOQUEAR_REGISTROS_EM_EDICAO")> Public Property BloquearRegistrosEmEdicao As Boolean
        <Column("X_RATEAR_DESCONTO_PRODUTO_PROMOCAO")> Public Property RatearDescontoProdutoPromocao As Boolean
        <Column("X_PERMITIR_ENTIDADE_DUPLICADA")> Public Property PermitirEntidadeDuplicada As Boolean
        <Column("X_CONTROLAR_ESTOQUE_SERVICOS")> Public Property ControlarEstoqueServicos As Boolean
        <Column("X_PERMITIR_ALTERAR_CLIENTE_LANCAMENTOS_SAIDA")> Public Property PermitirAlterarClienteLancamentosSaida As Boolean
        <Column("X_ENVIAR_EMAIL_TRANSPORTADOR")> Public Property EnviarEmailTransportador As Boolean
        <Column("X_CONFIGURA_COLUNA_GRID_PESQUISA")> Public Property ConfiguraColinaGridPesquisa As Boolean
        <Column("X_CONTABILIZAR")> Public Property Contabilizar As Boolean
        <Column("X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE")> Public Property AtualizarContaContabil As Boolean
        <Column("X_VALIDAR_DESCONTO_MARCA")> Public Property ValidarDescontoMarca As Boolean
        ''' <summary>
        ''' Three separate switches limit a seller's view by document kind: orders, quotes and sales
        ''' notes.
        ''' </summary>
        <Column("X_VENDEDOR_VISUALIZA_SOMENTE_PEDIDOS_PROPRIOS")> Public Property VendedorVisualizaSomentePedidosProprios As Boolean
        <Column("X_VENDEDOR_VISUALIZA_SOMENTE_ORCAMENTOS_PROPRIOS")> Public Property VendedorVisualizaSomenteOrcamentosProprios As Boolean
        <Column("X_VENDEDOR_VISUALIZA_SOMENTE_NOTA_VENDA_PROPRIOS")> Public Property VendedorVisualizaSomenteNotaVendaProprios As Boolean
        <Column("X_PERMISSAO_USUARIO_FILIAL")> Public Property PermissaoUsuarioFilial As Boolean
        <Column("NR_COPIAS_GERAR_DANFE")> Public Property CopiasGerarDanfe As Long
        <Column("NR_PADRAO_CONFIGURACAO_COLUNAS_PESQUISAS")> Public Property ConfigurarColunaPesquisa As Long
        <Column("X_VALIDAR_CLIENTES_FILIAL")> Public Property ValidarClientesFilial As Boolean
        <Column("X_VALIDAR_NATUREZA_SAIDA_GRADE_TRIBUTARIA")> Public Property ValidarNaturezaSaidaGradeTributaria As Boolean
        ''' <summary>
        ''' Unlike the other NR_ settings, which are Long, this ordering code is an Integer.
        ''' </summary>
        <Column("NR_PADRAO_ORDENACAO_ESTOQUE_PESQUISA_MATERIAIS")> Public Property PadraoOrdernacaoEstoquePesquisaMateriais As Integer
        <Column("X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS")> Public Property CriarContaContabilPlanoTodasEmpresas As Boolean
        <Column("X_VALIDAR_ENTIDADES_ESPECIFICAS_MATERIAL")> Public Property ValidarEntidadesEspecificasMateriais As Boolean
        <Column("X_VERIFICAR_LIMITE_PRODUTO_PF_ANTES_DT_VENCIMENTO_PF")> Public Property VerificarLimiteProdutoPfAntesDtVencimentoPf As Boolean
        <Column("X_VALIDAR_PESSOAS_AUTORIZADAS")> Public Property ValidarPessoasAutorizadas As Boolean
        <Column("X_PERMITE_ALTERAR_VEICULOS_NOVOS")> Public Property PermitirAlterarVeiculosNovos As Boolean
        <Column("NR_METODO_PERIODO_CONTABIL")> Public Property MetodoPeriodoContabil As Long
        <Column("X_SUGERIR_ALMOXARIFADO_CONSULTA_ESTOQUE")> Public Property SugerirAlmoxarifadoConsultaEstique As Boolean
        ''' <summary>
        ''' Adding a setting means adding a column to the source and a property with its Column
        ''' attribute here.
        ''' </summary>
        <Column("X_MOVIMENTAR_ESTOQUE_IMPORTAR_NFCE")> Public Property MovimentarEstoqueImportarNfce As Boolean
    End Class

    ''' <summary>The customisation of the installation (TBL_CONFIGURACOES_PERSONALIZACAO).</summary>
    <Table("TBL_CONFIGURACOES_PERSONALIZACAO", Schema:="DBO")>
    Public Class ConfiguracoesPersonalizacao
        <Key><Column("CD_ID")> Public Property Codigo As Integer
        ''' <summary>The reseller code, ciphered as the passwords are.</summary>
        <Column("CD_REVENDA_MIVORIO")> Public Property CodigoRevendaMivorio As String

        ''' <summary>The reseller code in plain text (empty when none is set).</summary>
        Public Function DesencriptarCodigoRevendaMivorio() As String
            ' Each call builds a new CriptografiaServico and deciphers the stored column. Nothing
            ' is cached and CodigoRevendaMivorio is not reassigned, so the plain code is produced
            ' afresh on every call.
            Return New Bibliotecas.Criptografias.CriptografiaServico().Decifra(CodigoRevendaMivorio)
        End Function
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Padroes.Enum

    ''' <summary>The program that logs in.</summary>
    Public Enum Sistema
        ''' <summary>
        ''' The explicit values 1 and 2 leave no member at 0, so an unset Sistema variable, which
        ''' defaults to 0, matches neither program.
        ''' </summary>
        Empresarial = 1
        PDV = 2
    End Enum

End Namespace
