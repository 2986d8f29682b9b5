''' <summary>
''' Declares native entry points of CliSitef32I.dll, grouped by its own headings into configuration,
''' function start and continuation, a pending-transaction count and finalisation. Declare without a
''' charset modifier marshals the strings as ANSI, and most entries return an Integer status, while
''' the finalisation entry is a Sub with no result to check.
''' </summary>
Module Sitef

   ''' <summary>
   ''' With no Alias clause the Visual Basic name is also the export looked up in the DLL, so
   ''' renaming a declaration breaks its binding at the first call.
   ''' </summary>
   Public Declare Function VerificaPresencaPinPad Lib "CliSitef32I.dll" () As Integer
   Public Declare Function EscreveMensagemPermanentePinPad Lib "CliSitef32I.dll" (ByVal Mensagem As String) As Integer
   Public Declare Function LeCartaoSeguro Lib "CliSitef32I.dll" (ByVal Mensagem As String) As Integer
   '********   Inicialização via Produção   ********  
   Public Declare Function ConfiguraIntSiTefInterativo Lib "CliSitef32I.dll" (ByVal pEnderecoIP As String, ByVal pCodigoLoja As String, ByVal pNumeroTerminal As String, ByVal ConfiguraResultado As Integer) As Integer

   '********   Inicialização via Produção   ********  
   Public Declare Function ConfiguraIntSiTefInterativoEx Lib "CliSitef32I.dll" (ByVal pEnderecoIP As String, ByVal pCodigoLoja As String, ByVal pNumeroTerminal As String, ByVal ConfiguraResultado As Integer, ByVal ParamAdic As String) As Integer


   '********   Definição da execução de Funções   ********  
   Public Declare Function IniciaFuncaoSiTefInterativo Lib "CliSitef32I.dll" (ByVal Funcao As Integer, ByVal pValor As String, ByVal pCuponFiscal As String, ByVal pDataFiscal As String, ByVal pHorario As String, ByVal pOperador As String, ByVal pParamAdic As String) As Integer

   ''' <summary>
   ''' The four ByRef integers are written back by the library, so callers must pass variables, not
   ''' constants or expressions, to receive the next command, field type and size limits.
   ''' </summary>
   Public Declare Function ContinuaFuncaoSiTefInterativo Lib "CliSitef32I.dll" (ByRef pProximoComando As Integer, ByRef pTipoCampo As Integer, ByRef pTamanhoMinimo As Integer, ByRef pTamanhoMaximo As Integer, ByVal pBuffer As String, ByVal TamMaxBuffer As Integer, ByVal ContinuaNavegacao As Integer) As Integer

   ''' <summary>
   ''' Takes the fiscal date and coupon number as strings and returns the pending count as a plain
   ''' Integer.
   ''' </summary>
   Public Declare Function ObtemQuantidadeTransacoesPendentes Lib "CliSitef32I.dll" (ByVal DataFiscal As String, ByVal NumeroCupon As String) As Integer

   '********   Finalização das Funções   ********  
   Public Declare Sub FinalizaTransacaoSiTefInterativo Lib "CliSitef32I.dll" (ByVal Confirma As Integer, ByVal pNumeroCuponFiscal As String, ByVal pDataFiscal As String, ByVal pHorario As String)

End Module
