''' <summary>
''' The module's session state. Conexao.Conectar copies the host's values in here; every screen and
''' module of this library reads them by these names.
''' </summary>
Public Module Variaveis

    'Conexões, copiadas da aplicação principal por Conexao.Conectar
    Public CnBanco As ADODB.Connection
    ''' <summary>
    ''' Declared without New, so it stays Nothing until a connection is assigned, and any use before
    ''' that fails with a null reference.
    ''' </summary>
    Public CnBanco_Log As ADODB.Connection
    ''' <summary>
    ''' Declared with New, so a connection object exists as soon as the module loads, even before
    ''' Conexao.Conectar runs; nothing here opens it.
    ''' </summary>
    Public CnBanco_PedidosWeb As New ADODB.Connection
    Public User_DB As String = String.Empty
    Public Senha_DB As String = String.Empty
    Public Ds_Server_Name As String = String.Empty
    Public Ds_Database_Name As String = String.Empty
    ''' <summary>
    ''' Like the other Boolean and Long fields here that have no initializer, this starts as False
    ''' or 0 until the host sets it.
    ''' </summary>
    Public X_Database_Log As Boolean
    Public Ds_Dateformat As String = String.Empty
    Public Cod_Empresa_Pedido_Web As Long

    'Conexão com o banco Firebird/PostgreSQL do Mivorio Tributário
    Public ConexaoBancoDadosFireBird As Mivorio.Empresarial.IntegracaoTributario.GerenciadorFirebirdPostgreSql
    Public Ds_Conexao_FB As String = String.Empty
    Public RepositorioFirebird As Mivorio.Empresarial.Repositorio.RepositorioBase
    Public cFirebird As FirebirdSql.Data.FirebirdClient.FbConnection

    'Sessão
    Public Codigo_Usuario As Long
    Public Codigo_Empresa As Long
    Public Codigo_Filial As Long
    Public Codigo_Empresa_Mivorio_Tributario As Long
    Public Cod_Grupo_Usuario As String = String.Empty
    Public X_Permissoes_Usuario_por_Filial As Boolean = False
    Public Dt_Servidor As String = String.Empty
    Public Ds_Endereco_WebService As String = String.Empty
    Public CodTkWs As String = "<TOKEN_WEBSERVICE>"
    Public Ds_Nome_Certificado As String = String.Empty
    Public Ds_Impressora_Padrao As String = String.Empty
    Public Proxy As System.Net.WebProxy
    Public X_Faturar_Automaticamente As Boolean = False
    Public X_Imprimir_Boleto_Faturamento_Rapido As Boolean = False
    Public X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE As Boolean = False
    Public X_DistribuirCentroCustoPlanoContasGerencial As Boolean = False

    'Controles da janela principal
    Public frm_Pai As Form
    Public ErrorProvider As ErrorProvider
    Public ProgressBar As ProgressBar
    Public img_Menus As ImageList
    Public st_Status As ToolStripStatusLabel
    Public Loading As MRG.Controls.UI.LoadingCircleToolStripMenuItem
    Public sta_Menu As StatusStrip
    Public Menu As MenuStrip
    Public Menu_Suspenso As ToolStrip

    'Teclas do usuário (Carrega_Teclas_Usuario)
    Public Cd_Novo As Integer
    Public Cd_Editar As Integer
    Public Cd_Excluir As Integer
    Public Cd_Pesquisar As Integer
    Public Cd_Imprimir As Integer
    Public Cd_Salvar As Integer
    Public Cd_Cancelar As Integer
    Public Cd_Ajuda As Integer
    Public Cd_InfoTab As Integer
    Public Cd_Sair As Integer
    Public Cd_Campo_Pesq As Integer

    'Pesquisas
    Public frm_Nome As String = String.Empty
    Public frm_Chamou As String = String.Empty
    Public txt_DescCampo As String = String.Empty
    Public Codigo_Pesquisado As Long
    Public Codigo_Campo As Integer
    Public X_Metodo As Boolean
    ''' <summary>
    ''' Starts at 0. Like every field of this module, it is shared by all screens, so a value one
    ''' screen sets is what the next screen reads.
    ''' </summary>
    Public Nr_Minimo_Caracter_Pesquisas As Long = 0
    Public Ds_OrderBy As String = String.Empty
    Public Ds_Tabela As String = String.Empty
    Public Ds_View As String = String.Empty
    Public Ds_Formula_Relatorio As String = String.Empty

    'Exportações e importações
    Public Ds_Nome_Arquivo_Log As String = String.Empty
    Public Ds_Nome_Arquivo As String = String.Empty
    Public Ds_Caminho_Arquivo As String = String.Empty
    Public Dt_Inventario As String = String.Empty
    ''' <summary>
    ''' Dt_Inicial and Dt_Final are joined as text into the accounts-payable export file name,
    ''' Contas_a_Pagar__&lt;Dt_Inicial&gt;--&lt;Dt_Final&gt;___..., so whatever they hold,
    ''' separators included, becomes part of the path.
    ''' </summary>
    Public Dt_Inicial As String = String.Empty
    Public Dt_Final As String = String.Empty
    Public Codigo_Impressora As String = String.Empty
    Public Cod_Faturamento As Long
    Public X_PDV As Boolean
    Public Nr_Total As Long
    Public Nr_Inseridos As Long
    Public Nr_Desconsiderados As Long
    ''' <summary>
    ''' Both lists are created empty when the module loads and last for the whole session, so
    ''' entries one caller adds are still there for the next until someone clears them.
    ''' </summary>
    Public Lista_TabelaCTBFis As New List(Of TabelaCTBFis)
    Public Lista_NaturezaCFOPCTB As New List(Of NaturezaCFOP)

End Module
