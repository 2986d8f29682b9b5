' Maps the user table, holding login, name, links to an entity, a group and a current account, and
' a long list of per-user permissions and preferences. It also maps the table of the user's
' shortcut keys. Most permissions are Boolean X_ columns; a few are numeric NR_ or VL_ columns
' whose codes are not defined here. TeclasUsuario has neither a Key attribute nor a user column,
' so nothing in the class itself ties a set of keys to a user.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Mivorio.Empresarial.Entities.Usuarios

    ''' <summary>A user of the system and the settings of his profile (TBL_USUARIOS).</summary>
    <Table("TBL_USUARIOS", Schema:="DBO")>
    Public Class Usuario
        ''' <summary>
        ''' The key column is CD_CODUSUARIO, while other tables in this document store user codes in
        ''' CD_USUARIO and CD_USUARIOAT columns as Integer? values.
        ''' </summary>
        <Key><Column("CD_CODUSUARIO")> Public Property Codigo As Integer
        <Column("DS_LOGIN")> Public Property Login As String
        <Column("DS_USUARIO")> Public Property Nome As String
        <Column("CD_ENTIDADE")> Public Property CodigoEntidade As Integer?
        <Column("CD_GRUPO")> Public Property CodigoGrupo As Integer?
        <Column("CD_CONTA_CORRENTE")> Public Property CodigoContaCorrente As Integer?
        ''' <summary>
        ''' Nullable, so a missing limit (Nothing) stays apart from zero days.
        ''' DiasAlterarLancamentos below is a plain Integer with no such state.
        ''' </summary>
        <Column("NR_DIAS_LOGAR_SISTEMA")> Public Property DiasLogarSistema As Integer?
        <Column("X_ADMINISTRADOR")> Public Property Administrador As Boolean
        <Column("X_VENDEDOR")> Public Property Vendedor As Boolean
        <Column("X_CONTROLA_IMPRESSAO_NOTA_FISCAL")> Public Property ControlarImpressaoNotaFiscal As Boolean
        <Column("DS_IMPRESSORA_PADRAO_DANFE")> Public Property ImpressoraPadraoDanfe As String
        <Column("X_PERMITIR_REIMPRIMIR_NOTA_FISCAL")> Public Property PermitirReimprimirNotaFiscal As Boolean
        <Column("X_PERMITIR_BAIXAR_ADIANTAMENTO_ENTIDADE")> Public Property PermitirBaixarAdiantamentoEntidade As Boolean
        <Column("X_PERMITIR_CONFIGURAR_COLUNAS")> Public Property PermitirConfiguirarColunas As Boolean
        <Column("NR_DIAS_ALTERAR_LANCAMENTOS")> Public Property DiasAlterarLancamentos As Integer
        ''' <summary>
        ''' Print style and destination are Integer codes whose values are not defined in this
        ''' class.
        ''' </summary>
        <Column("NR_ESTILO_IMPRESSAO")> Public Property EstiloImpressao As Integer
        <Column("NR_DESTINO_IMPRESSAO")> Public Property NumeroDestinoImpressao As Integer
        <Column("X_EXIBIR_CONFIGURAR_IMPRESSAO")> Public Property ExibirConfigurarImpressao As Boolean
        <Column("X_PERMITIR_SELECIONAR_PROMOCAO")> Public Property PermitirSelecionarPromocao As Boolean
        <Column("NR_MINIMO_CARACTER_PESQUISAS")> Public Property MinimoCaracterPesqusias As Integer
        <Column("X_PERMITIR_DESBLOQUEAR_REGISTRO")> Public Property PermitirDesbloquearRegistro As Boolean
        <Column("X_PERMITIR_EDITAR_VALOR_MARKUP_CALCULADO")> Public Property PermitirEditarValorMarkupCalculado As Boolean
        <Column("X_SUGERIR_DATA_ATUAL_LOGIN")> Public Property SugerirDataAtualLogin As Boolean
        <Column("X_ALTERA_ORCAMENTO_VENCIDO")> Public Property AlterarOrcamentoVencido As Boolean
        <Column("X_PERMITIR_VALOR_ABAIXO_MINIMO_CONDICOES_ESPECIAIS")> Public Property PermitirValorAbaixoMinimoCondicoesEspeciais As Boolean
        <Column("X_VISUALIZA_PRODUTO_INATIVOS")> Public Property VisualizarProdutosInativos As Boolean
        <Column("X_EDOC")> Public Property Edoc As Boolean
        <Column("X_EXIBIR_COMPROMISSOS_PENDENTE")> Public Property ExibirCompromissosPendentes As Boolean
        ''' <summary>
        ''' A non-nullable Decimal, so the limit always holds a value.
        ''' </summary>
        <Column("VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS")> Public Property ValorMaximoAvancarSituacaoOrcamentos As Decimal
        ''' <summary>
        ''' Despite the Permitir name, this is an Integer code rather than a Boolean switch; its
        ''' values are not defined here.
        ''' </summary>
        <Column("NR_PERMISSAO_GERAR_MARKUP")> Public Property PermitirGerarMarkup As Integer
        <Column("X_SOLICITAR_SENHA_INTERNET_PROXY")> Public Property SolicitarSenhaInternetProxy As Boolean
        <Column("X_AUTORIZA_ATIVAR_INATIVAR_CLIENTE")> Public Property AutorizaAtivarInativarCliente As Boolean
        <Column("X_PERMITE_IMPRIMIR_DANFE_CANCELADA")> Public Property PermitirImprimirDanfeCancelada As Boolean
    End Class

    ''' <summary>The user's shortcut keys (TBL_TECLAS_USUARIO).</summary>
    <Table("TBL_TECLAS_USUARIO", Schema:="DBO")>
    Public Class TeclasUsuario
        ''' <summary>
        ''' Eleven actions each get an Integer key code in a CD_ column of their own.
        ''' </summary>
        <Column("CD_NOVO")> Public Property TeclaNovo As Integer
        <Column("CD_EDITAR")> Public Property TeclaEditar As Integer
        <Column("CD_EXCLUIR")> Public Property TeclaExcluir As Integer
        <Column("CD_PESQUISAR")> Public Property TeclaPesquisar As Integer
        <Column("CD_IMPRIMIR")> Public Property TeclaImprimir As Integer
        <Column("CD_SALVAR")> Public Property TeclaSalvar As Integer
        <Column("CD_CANCELAR")> Public Property TeclaCancelar As Integer
        <Column("CD_AJUDA")> Public Property TeclaAjuda As Integer
        <Column("CD_INFOTAB")> Public Property TeclaInfoTab As Integer
        <Column("CD_SAIR")> Public Property TeclaSair As Integer
        <Column("CD_CAMPO_PESQ")> Public Property TeclaCampoPesquisar As Integer
    End Class

End Namespace
