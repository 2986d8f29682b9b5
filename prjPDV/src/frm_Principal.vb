Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Negocios.Integracoes.Stone.Empresarial
Imports Mivorio.Empresarial.Negocios.ReformaTributaria
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Repositorio.PDV
Imports Mivorio.Empresarial.Repositorio.Usuarios

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Principal
    Inherits Form


#Region "Declaração de Variáveis/Objetos"

    ''' <summary>
    ''' This field and _financeiroRepositorio are two separate fields of the same type.
    ''' Assigning one leaves the other as it was, so each one must be set before the code that
    ''' reads it.
    ''' </summary>
    Private _repositorioFinanceiro As FinanceiroRepositorio
    Private _repositorioUsuario As UsuarioRepositorio
    Private _materialRepositorio As MaterialRepositorio
    Private _faturamentoRepositorio As FaturamentoRepositorio
    Private _pdvRepositorio As PdvRepositorio
    Private _configuracaoFaturamento As FaturamentoConfiguracao
    Private _formaPagamento As FormaPagamento
    Private _entidadeRepositorio As EntidadeRepositorio
    Private _integracaoStone As IntegracaoStoneWebHookServico
    Private _caixaProcessamento As ProcessamentoTransacaoViewModel
    ''' <summary>
    ''' A CancellationTokenSource cannot be reset after Cancel, so a new source is needed for
    ''' each later operation that must be cancellable. It is IDisposable, and the form owns
    ''' whatever instance it holds.
    ''' </summary>
    Private _tokenCancelamento As CancellationTokenSource
    ''' <summary>
    ''' This is the second FinanceiroRepositorio field. It is Nothing until assigned, whatever
    ''' _repositorioFinanceiro holds.
    ''' </summary>
    Private _financeiroRepositorio As FinanceiroRepositorio
    Private _configuracoesPadraoRepositorio As PadroesRepositorio
    ''' <summary>
    ''' These result codes are compared as strings. They match only text that is exactly "0",
    ''' "41" or "70"; a padded value such as "00" or " 0" is a different string and will not
    ''' match.
    ''' </summary>
    Private Const TRANSACAO_APROVADA As String = "0"
    Private Const CONSULTA_CDC As String = "41"
    Private Const CONSULTA_CHEQUE As String = "70"

    'VARIAÁVEL UTILIZADA PARA IDENTIFICAR SE A TRANSAÇÃO DE ADIANTAMENTO FOI REALIZADA

    ''' <summary>
    ''' Shared, so there is one bootstrapper for the whole process. Every instance of this form,
    ''' and any other class, sees the same object, and replacing it affects all of them.
    ''' </summary>
    Public Shared boot As InteropBootstrapper
    Private _reformaTributariaServico As ReformaTributariaServico


    Private Promocao As Promocao

    ' Porta da balança para comunicação 
    Dim Porta_Leitora_Balanca As SerialPort
    ' Variável de controle para atualizar a descrição do produto

    ' Armazena as formas de pagamentos informadas no fechamento do cupom

    ' Class utilizada para armazenar os dados que serão gravados na ECF

    ' Armazena o número do item lançado na ECF
    Private tipoEmissao As Integer
    Private modeloImpressao As Integer
    Private cdFrete As Integer

    ''' <summary>
    ''' Holds the contingency type chosen for the current emission. The separate isContingencia
    ''' flag records whether the sale itself ran in contingency, so the two can differ.
    ''' </summary>
    Private modoContingencia As TipoContingencia

    ' Idpdvemaisdocumentos para inserir posteriormente no fechamento do cupom.

    'Identificador da conta gerencial para inserir os lançamentos de tarifa
    ' -seja débito automático ou boleto.

    ' Armazena o número do cupom atual.

    ''' <summary>
    ''' Nothing until read from the printer. Compare with String.IsNullOrEmpty rather than with
    ''' "".
    ''' </summary>
    Private _numeroSerieImpressora As String
    ''' <summary>
    ''' Starts at 0, the Integer default. A recovered printer code of 0 cannot be told apart
    ''' from one that was never recovered.
    ''' </summary>
    Private _codigoImpressoraRecuperado As Integer

    ''' <summary>
    ''' Shared, so the change amount is not tied to one sale or one form instance. It keeps the
    ''' last value written until code resets it, and other classes can read or change it.
    ''' </summary>
    Public Shared Vl_Troco As Decimal
    ''' <summary>
    ''' Decimal keeps cent amounts exact. For example, 0.10 added ten times gives exactly 1.00,
    ''' which a binary floating type does not guarantee.
    ''' </summary>
    Private Vl_Total As Decimal

    'Armazena os valores de pagamentos utilizados para pagto com mais de uma forma de pagto

    'Variáveis de totais de serviço e produto para gerar DAV de serviço

    ''' <summary>
    ''' Three Long codes that start at 0. Zero is the default value, so code that needs "no
    ''' document loaded" must not rely on zero being a valid code.
    ''' </summary>
    Private Cd_Pre_Venda, Cd_DAV, Cd_DAV_OS As Long
    Private Nr_Pagamento_Utilizados As Long
    Private X_Produto_Promocao As Boolean

    ' CNPJ, IE, Razao Social para envio ao cupom

    ' Armazena a forma de pagamento para gerar o cupom fiscal
    Private formaPagamento() As String
    ''' <summary>
    ''' Public text identifier. Other classes can read and overwrite it between steps of a sale.
    ''' </summary>
    Public idPagamentoEnvio As String

    ' Variável de controle CPF
    ''' <summary>
    ''' Shared like the name below. The customer data kept here carries over into the next sale
    ''' unless it is cleared when a sale starts or ends.
    ''' </summary>
    Public Shared enderecoClienteCpf As String
    ''' <summary>
    ''' Shared. Any form instance or other class that writes this name changes it for all
    ''' readers.
    ''' </summary>
    Public Shared nomeClienteCpf As String

    'Variável para verificar se existe registro de produtos que disparem o desconto por quantidade

    'Armazena o saldo do adiantamento

    ' Variáveis de controle de atualização
    Dim X_IniciouTEF As Boolean
    Dim X_IniciouTEF_Cheque As Boolean

    ' Variável que armazena o uso do parâmetro de consulta se é para usar o melhor pagamento de acordo com o PGTO

    ' Prepara para imprimir o relatório de operador

    ' Armazena se usuário poderá abrir a gaveta pelo funçao de Abrir Gaveta

    'Declara variável permiteFechamento

    'Variável para controlar se foi modo contingência a venda


    ' Variável de controle de Stone Empresa

    'Variável utilizada para controle de uma virificação onde caso ocorra um erro, será armazenada na propriedade

    'Variável de controle caso o pagamento seja com saldo do adiantamento

    ''' <summary>
    ''' Recupera o valor inserido na venda e compara com o parametro
    ''' </summary>
    Private ValorSolicitarCPFConsumidor As Decimal

    Private _permanecerPesquisa As Boolean

    ''' <summary>
    ''' Informar se está tentando realizar uma promoção
    ''' </summary>
    Private _permitirDescontoPromocao As Boolean

#End Region

    ''' <summary>
    ''' Container for the non-visual components that the Windows Forms designer creates for this
    ''' form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnu_Fiscal_NFCe_Certificado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_NFCe_Configuracoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_AlterarQuantidade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_CancelarItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_FecharVenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_FechamentoCaixa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programar_ECF_RetornaModeloMarcaECF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Recarregar_Forma_Pagto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_NotaFiscalPaulista As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programar_ECF_ArredondamentoTruncamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programar_ECF_ProgramaArredondamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programar_ECF_ProgramaTruncamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents st_Parcelas_PDV As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnu_Fiscal_NFCe_Gerenciamento_Arquivo_NFCE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_Registros_PAFECF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_LMF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_ARQUIVO_LMF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cadastros_PAF_ECF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Relatorio_Operador As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SAT_CFE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Gerenciar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SAT_CFe_Certificado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Configuracoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SAT_Gerenciamento_Arquivo_SATCFE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SAT_ConsultaLOG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_VlUnitario As TextBox
    Friend WithEvents mnu_ConfiguracaoInterfaceRedeSATCFe As ToolStripMenuItem
    Friend WithEvents RecarregarVendaCancelada As ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Cadastro As ToolStripMenuItem
    Friend WithEvents mnu_SAT_TrocaCodigoAtivacao As ToolStripMenuItem
    Friend WithEvents mnu_Ativar_Software_SAT As ToolStripMenuItem
    Friend WithEvents mnu_Atualiza_Software_SAT As ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Consultas As ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Consulta_Status As ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Consulta_Comunicacao_AC_SAT As ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_SATCFe_Consulta_Teste_Fim_a_Fim As ToolStripMenuItem
    Friend WithEvents cbxGerarNFPafSC As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtNumeroDocumento As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents btn_Forma_Pagamento_Parcelas As Button
    Friend WithEvents lbl_Convenio As Label
    Friend WithEvents lbl_Pessoa_Compradora As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lab_Cliente As Label
    Friend WithEvents lbl_Vendedor As Label
    Friend WithEvents lab_Vendedor As Label
    Friend WithEvents txt_Vendedor As TextBox
    Friend WithEvents lbl_Cliente As Label
    Friend WithEvents txt_Cliente As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lab_FormaPagamento As Label
    ''' <summary>
    ''' The amount typed here is text and must be parsed before use. An empty box is not zero.
    ''' </summary>
    Friend WithEvents txt_VlPagar As TextBox
    Friend WithEvents cmb_FormaPagamento As ComboBox
    Friend WithEvents pnlNFPafSCAuxiliar As Panel
    Friend WithEvents txtSerieNotaAuxiliar As TextBox
    Friend WithEvents cbxGerarNFPafSCAuxiliar As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtNumeroDocumentoAuxiliar As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents btnGerarXMLPafECF As ToolStripMenuItem
    ''' <summary>
    ''' Accented identifier. It must match exactly wherever it is referenced.
    ''' </summary>
    Friend WithEvents AtivaçãoDoEquipamentoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GerenciamentoBlocoXToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogReduçaoZToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogEstoqueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lbl_Codigo_Pesquisa As Label
    Friend WithEvents lbl_Empresa As Label
    Friend WithEvents pb_Empresa As PictureBox
    Friend WithEvents lblJuroComposto As Label
    Friend WithEvents txtValorJuroComposto As TextBox
    Friend WithEvents mnu_Fiscal_Registros_PafNfceSc As ToolStripMenuItem
    Friend WithEvents mnu_Registros_Meios_Pagamento_PAFNFCe As ToolStripMenuItem
    Friend WithEvents SHIFTIIdentificarCupomCPFCNPJToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuAbriarCaixa As ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_ConfigurarIndicadorPresenca As ToolStripMenuItem
    Friend WithEvents mnuCentralCertificado As ToolStripMenuItem

    ''' <summary>
    ''' Declared Ansi, so both strings are marshalled as ANSI text to FindWindowA. A zero result
    ''' means no top-level window matched the given class and window name. Pass Nothing for
    ''' either argument to leave that criterion out.
    ''' </summary>
    Private Declare Ansi Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

End Class
