' Declares the entry points of the fiscal printer driver CONVECF.DLL and turns the printer's
' status after a command into operator messages. A caller runs a driver function and stores its
' return code in the shared iRetorno. It then calls one of the check routines at the end, which
' reads the status itself: ack and St1 to St3 through ECF_RetornoImpressoraMFD, or the fiscal
' flags word through ECF_FlagsFiscais. These routines share iRetorno, iAck and iSt1 to iSt3 rather
' than taking parameters, so they only describe the most recent command if called straight after
' it. They also show message boxes and, in one case, write to a label on frm_ConfigECF_PDV, so
' they need the UI thread and that form.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Friend limits the module to this assembly, and as a Module its members are shared and callable
''' without qualification, which is how the status routines reach the declarations and the shared
''' status variables.
''' </summary>
Friend Module ECF_ECF
    ''' <summary>
    ''' Each Declare binds a Visual Basic name to the export of the same name in CONVECF.DLL. With
    ''' no Ansi, Unicode or Auto modifier, String parameters are marshalled as ANSI text. The port
    ''' open and close pair brackets the calls that talk to the printer.
    ''' </summary>
    Declare Function ECF_AbrePortaSerial Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_FechaPortaSerial Lib "CONVECF.DLL" () As Integer
    ''' <summary>
    ''' ByRef Integer parameters are outputs: the DLL writes the value into the caller's variable,
    ''' and the Integer result is the call's return code.
    ''' </summary>
    Declare Function ECF_VerificaFlagCorteMFD Lib "CONVECF.DLL" (ByRef iFlag As Integer) As Integer
    Declare Function ECF_VerificaImpressoraLigada Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_FlagsFiscais Lib "CONVECF.DLL" (ByRef FlagFiscal As Integer) As Integer
    Declare Function ECF_VerificaEstadoImpressora Lib "CONVECF.DLL" (ByRef ACK As Integer, ByRef ST1 As Integer, ByRef ST2 As Integer) As Integer
    Declare Function ECF_VerificaEstadoImpressoraMFD Lib "CONVECF.DLL" (ByRef Ack As Integer, ByRef St1 As Integer, ByRef St2 As Integer, ByRef St3 As Integer) As Integer
    ''' <summary>
    ''' This is the status reader used by Sweda_Verifica_iRetorno_Impressora and Sweda_Verifica_ST
    ''' to refill iAck, iSt1, iSt2 and iSt3 after a command.
    ''' </summary>
    Declare Function ECF_RetornoImpressoraMFD Lib "CONVECF.DLL" (ByRef Ack As Integer, ByRef St1 As Integer, ByRef St2 As Integer, ByRef St3 As Integer) As Integer
    Declare Function ECF_StatusEstendidoMFD Lib "CONVECF.DLL" (ByRef iStatus As Integer) As Integer
    ''' <summary>
    ''' Programming calls such as this one change the printer's stored setup rather than read it.
    ''' The text layout they accept is defined by the driver and is not checked on this side.
    ''' </summary>
    Declare Function ECF_ProgramaFormasPagamento Lib "CONVECF.DLL" (ByRef TabFormaPag As String) As Integer
    ''' <summary>
    ''' The ICMS_ou_ISS selector goes by value as a plain integer. The library name differs only in
    ''' letter case from the other declarations, and Windows file names ignore case, so all of them
    ''' load the same DLL.
    ''' </summary>
    Declare Function ECF_ProgramaAliquota Lib "CONVECF.dll" (ByRef Aliquota As String, ByVal ICMS_ou_ISS As Integer) As Integer
    ''' <summary>
    ''' Most readers from here on take a ByRef String, and the DLL hands its answer back through it.
    ''' Any length the driver expects of that buffer is up to the caller to supply.
    ''' </summary>
    Declare Function ECF_RetornoAliquotas Lib "CONVECF.DLL" (ByRef cAliquotas As String) As Integer
    Declare Function ECF_RegistrosTipo60 Lib "CONVECF.dll" () As Integer
    Declare Function ECF_VersaoDll Lib "CONVECF.DLL" (ByRef Versao As String) As Integer
    Declare Function ECF_VersaoFirmwareMFD Lib "CONVECF.DLL" (ByRef Firmware As String) As Integer
    Declare Function ECF_NumeroSerieMFD Lib "CONVECF.DLL" (ByRef NumSerie As String) As Integer
    Declare Function ECF_NumeroSerieMemoriaMFD Lib "CONVECF.DLL" (ByRef NumeroSerieMFD As String) As Integer
    ''' <summary>
    ''' These calls read totals and ranges kept by the printer. Values travel as text in both
    ''' directions, so any numeric parsing belongs to the caller.
    ''' </summary>
    Declare Function ECF_Acrescimos Lib "CONVECF.DLL" (ByRef ValorAcresc As String) As Integer
    Declare Function ECF_Descontos Lib "CONVECF.DLL" (ByRef ValorDesc As String) As Integer
    Declare Function ECF_ValorFormaPagamentoMFD Lib "CONVECF.DLL" (ByRef FormaPag As String, ByRef Valor As String) As Integer
    Declare Function ECF_ValorTotalizadorNaoFiscalMFD Lib "CONVECF.DLL" (ByRef Totaliza As String, ByRef Valor As String) As Integer
    Declare Function ECF_VerificaTotalizadoresNaoFiscais Lib "CONVECF.DLL" (ByRef Totalizadores As String) As Integer
    Declare Function ECF_NomeiaTotalizadorNaoSujeitoIcms Lib "CONVECF.DLL" (ByVal Indice As Integer, ByRef Totalizador As String) As Integer
    Declare Function ECF_VerificaRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef Recebimentos As String) As Integer
    Declare Function ECF_Cancelamentos Lib "CONVECF.DLL" (ByRef Cancel As String) As Integer
    Declare Function ECF_GrandeTotal Lib "CONVECF.DLL" (ByRef GT As String) As Integer
    Declare Function ECF_VerificaTotalizadoresParciaisMFD Lib "CONVECF.DLL" (ByRef Totalizadores As String) As Integer
    Declare Function ECF_DataHoraUltimoDocumentoMFD Lib "CONVECF.DLL" (ByRef DataHora As String) As Integer
    Declare Function ECF_DataHoraReducao Lib "CONVECF.DLL" (ByRef DataReducao As String, ByRef HoraReducao As String) As Integer
    Declare Function ECF_DataMovimentoUltimaReducaoMFD Lib "CONVECF.DLL" (ByRef Data As String) As Integer
    Declare Function ECF_InicioFimCOOsMFD Lib "CONVECF.DLL" (ByRef Inicial As String, ByRef Final As String) As Integer
    Declare Function ECF_InicioFimGTsMFD Lib "CONVECF.DLL" (ByRef GTInicial As String, ByRef GTFinal As String) As Integer
    Declare Function ECF_GrandeTotalUltimaReducaoMFD Lib "CONVECF.DLL" (ByRef GTotal As String) As Integer
    Declare Function ECF_DadosUltimaReducao Lib "CONVECF.DLL" (ByRef DadosRed As String) As Integer
    Declare Function ECF_MapaResumoMFD Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_DataHoraImpressora Lib "CONVECF.dll" (ByRef Data As String, ByRef Hora As String) As Integer
    ''' <summary>
    ''' The printer keeps its own state for an open coupon. St3 codes such as 7, 17, 23 and 25,
    ''' decoded in Sweda_Verifica_iRetorno_Impressora, report calls from this group made in a state
    ''' the printer does not accept.
    ''' </summary>
    Declare Function ECF_AbreCupomMFD Lib "CONVECF.DLL" (ByRef cCPF As String, ByRef cNome As String, ByRef cEnd As String) As Integer
    ''' <summary>
    ''' CasasDec is the only value passed by value. Quantity, price and discount are all strings, so
    ''' their format is set by the caller.
    ''' </summary>
    Declare Function ECF_VendeItem Lib "CONVECF.DLL" (ByRef CodProd As String, ByRef Descr As String, ByRef Aliq As String, ByRef TipQtde As String, ByRef Qtde As String, ByVal CasasDec As Integer, ByRef Preço As String, ByRef TipoDesc As String, ByRef Desc As String) As Integer
    Declare Function ECF_AcrescimoDescontoItemMFD Lib "CONVECF.DLL" (ByRef item As String, ByRef AcrescDesc As String, ByRef TipoAcrDesc As String, ByRef Valor As String) As Integer
    Declare Function ECF_CancelaItemGenerico Lib "CONVECF.DLL" (ByRef NumItem As String) As Integer
    Declare Function ECF_SubTotalizaCupomMFD Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_AcrescimoDescontoSubtotalMFD Lib "CONVECF.DLL" (ByRef AcrescDesc As String, ByRef TipoAcrDesc As String, ByRef Valor As String) As Integer
    Declare Function ECF_TotalizaCupomMFD Lib "CONVECF.DLL" () As Object
    ''' <summary>
    ''' Closing takes the payment method, the surcharge or discount, the amount paid and a message
    ''' together. St3 codes 16, 20 and 37 cover the refusals tied to these values.
    ''' </summary>
    Declare Function ECF_FechaCupom Lib "CONVECF.DLL" (ByRef MeioPag As String, ByRef AcresDesc As String, ByRef TipoAcrDesc As String, ByRef ValAcrDesc As String, ByRef ValorPago As String, ByRef Mens As String) As Integer
    Declare Function ECF_CancelaCupom Lib "CONVECF.DLL" () As Integer
    ''' <summary>
    ''' The management report open and close calls come as a pair. St3 codes 40 to 42 and 101 report
    ''' refusals around these reports.
    ''' </summary>
    Declare Function ECF_AbreRelatorioGerencial Lib "CONVECF.dll" () As Integer
    Declare Function ECF_FechaRelatorioGerencial Lib "CONVECF.dll" () As Integer
    ''' <summary>
    ''' These readers return the identifiers and settings stored in the printer, such as tax IDs,
    ''' currency symbol and header text.
    ''' </summary>
    Declare Function ECF_CNPJMFD Lib "CONVECF.DLL" (ByRef CNPJ As String) As Integer
    Declare Function ECF_InscricaoEstadualMFD Lib "CONVECF.DLL" (ByRef IE As String) As Integer
    Declare Function ECF_InscricaoMunicipalMFD Lib "CONVECF.DLL" (ByRef IM As String) As Integer
    Declare Function ECF_SimboloMoeda Lib "CONVECF.DLL" (ByRef Moeda As String) As Integer
    Declare Function ECF_ClicheProprietario Lib "CONVECF.DLL" (ByRef Cliche As String) As Integer
    Declare Function ECF_VerificaIndiceAliquotasIss Lib "CONVECF.DLL" (ByRef IndiceAliq As String) As Integer
    Declare Function ECF_UltimoItemVendido Lib "CONVECF.DLL" (ByRef UltimoItem As String) As Integer
    Declare Function ECF_SubTotal Lib "CONVECF.DLL" (ByRef SubTotal As String) As Integer
    Declare Function ECF_SubTotalComprovanteNaoFiscalMFD Lib "CONVECF.DLL" (ByRef SubTotalCNF As String) As Integer
    Declare Function ECF_ValorPagoUltimoCupom Lib "CONVECF.DLL" (ByRef Valor As String) As Integer
    Declare Function ECF_NumeroCupom Lib "CONVECF.DLL" (ByRef NumCupom As String) As Integer
    Declare Function ECF_VerificaFormasPagamentoMFD Lib "CONVECF.DLL" (ByRef FormasPag As String) As Integer
    ''' <summary>
    ''' The drawer is opened with a call that has no parameters, and its state comes back as text
    ''' through the ByRef string of the next declaration.
    ''' </summary>
    Declare Function ECF_AcionaGaveta Lib "CONVECF.dll" () As Integer
    Declare Function ECF_VerificaEstadoGaveta Lib "CONVECF.DLL" (ByRef EstadoGaveta As String) As Integer
    ''' <summary>
    ''' These counter readers each return one counter as text. Sweda_Verifica_Flags reports bit 8 as
    ''' a Z reduction already done, and the same day's flag can make the reduction call below fail.
    ''' </summary>
    Declare Function ECF_NumeroIntervencoes Lib "CONVECF.DLL" (ByRef Intervencoes As String) As Integer
    Declare Function ECF_ContadorCupomFiscalMFD Lib "CONVECF.DLL" (ByRef CupEmitidos As String) As Integer
    Declare Function ECF_NumeroCuponsCancelados Lib "CONVECF.DLL" (ByRef CuponsCanc As String) As Integer
    Declare Function ECF_NumeroOperacoesNaoFiscais Lib "CONVECF.DLL" (ByRef Operacoes As String) As Integer
    Declare Function ECF_ContadoresTotalizadoresNaoFiscaisMFD Lib "CONVECF.DLL" (ByRef Contadores As String) As Integer
    Declare Function ECF_VerificaRelatorioGerencialMFD Lib "CONVECF.DLL" (ByRef RelGerencial As String) As Integer
    Declare Function ECF_ContadorComprovantesCreditoMFD Lib "CONVECF.DLL" (ByRef Comprovantes As String) As Integer
    Declare Function ECF_ContadorOperacoesNaoFiscaisCanceladasMFD Lib "CONVECF.DLL" (ByRef OperCanc As String) As Integer
    Declare Function ECF_ContadorFitaDetalheMFD Lib "CONVECF.DLL" (ByRef ContadorFita As String) As Integer
    Declare Function ECF_ContadorRelatoriosGerenciaisMFD Lib "CONVECF.DLL" (ByRef QTRelat As String) As Integer
    Declare Function ECF_NumeroReducoes Lib "CONVECF.DLL" (ByRef CRZ As String) As Integer
    ''' <summary>
    ''' Sweda_Verifica_ReducaoZ reads the flag bit that says a reduction already took place, so it
    ''' can be tested before this call.
    ''' </summary>
    Declare Function ECF_ReducaoZ Lib "CONVECF.DLL" (ByRef Data As String, ByRef Hora As String) As Integer
    Declare Function ECF_LeituraX Lib "CONVECF.DLL" () As Integer
    ''' <summary>
    ''' St3 codes 39, 87 and 104 report refusals for these cash-out and cash-in operations.
    ''' </summary>
    Declare Function ECF_Sangria Lib "CONVECF.DLL" (ByRef Valor As String) As Integer
    Declare Function ECF_Suprimento Lib "CONVECF.DLL" (ByRef Valor As String, ByRef FormaPag As String) As Integer
    ''' <summary>
    ''' The non-fiscal receipt calls follow an open, record, totalize, pay and close shape. St3
    ''' codes 30, 33, 34, 48 and 96 report state errors within that sequence.
    ''' </summary>
    Declare Function ECF_AbreRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef CNPJ As String, ByRef Nome As String, ByRef Endereco As String) As Integer
    Declare Function ECF_EfetuaRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef IndiceTotal As String, ByRef ValorReceb As String) As Integer
    Declare Function ECF_TotalizaRecebimentoMFD Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_EfetuaFormaPagamentoMFD Lib "CONVECF.DLL" (ByRef FormaPag As String, ByRef ValorFPag As String, ByRef Parcelas As String, ByRef NomeFPag As String) As Integer
    Declare Function ECF_EfetuaFormaPagamento Lib "CONVECF.DLL" (ByRef FormaPagamento As String, ByRef ValorFormaPagamento As String) As Integer
    Declare Function ECF_FechaRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef Mensagem As String) As Integer
    Declare Function ECF_RecebimentoNaoFiscal Lib "CONVECF.DLL" (ByRef IndiceTotal As String, ByRef ValorReceb As String, ByRef FormaPag As String) As Integer
    Declare Function ECF_TerminaFechamentoCupom Lib "CONVECF.DLL" (ByRef Mensagem As String) As Integer
    Declare Function ECF_IniciaFechamentoCupom Lib "CONVECF.DLL" (ByRef AcrescimoDesconto As String, ByRef TipoAcrescimoDesconto As String, ByRef ValorAcrescimoDesconto As String) As Integer
    Declare Function ECF_VerificaZPendente Lib "CONVECF.DLL" (ByRef zPendente As String) As Integer
    ''' <summary>
    ''' These calls start and end card-payment mode and handle the linked non-fiscal vouchers. St3
    ''' codes 28, 29, 31, 80 and 82 report voucher-state refusals.
    ''' </summary>
    Declare Function ECF_IniciaModoTEF Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_AbreComprovanteNaoFiscalVinculado Lib "CONVECF.DLL" (ByRef FormaPag As String, ByRef Valor As String, ByRef NumeroCupom As String) As Integer
    Declare Function ECF_AbreComprovanteNaoFiscalVinculadoMFD Lib "CONVECF.DLL" (ByRef FormaPag As String, ByRef Valor As String, ByRef NumeroCupom As String, ByRef CNPJ As String, ByRef Nome As String, ByRef Endereco As String) As Integer
    Declare Function ECF_UsaComprovanteNaoFiscalVinculadoTEF Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    Declare Function ECF_UsaComprovanteNaoFiscalVinculado Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    Declare Function ECF_FechaComprovanteNaoFiscalVinculado Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_FinalizaModoTEF Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_SegundaViaNaoFiscalVinculadoMFD Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_ReimpressaoNaoFiscalVinculadoMFD Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_EstornoNaoFiscalVinculadoMFD Lib "CONVECF.DLL" (ByRef CGC As String, ByRef Nome As String, ByRef Endereco As String) As Integer
    ''' <summary>
    ''' The TEF helpers take a file path plus lock and time parameters as text, and they print from
    ''' or wait on files at that path.
    ''' </summary>
    Declare Function ECF_TEF_ImprimirRespostaCartao Lib "CONVECF.DLL" (ByRef path As String, ByRef MeioPag As String, ByRef Travar As String, ByRef valor As String) As Integer
    Declare Function ECF_TEF_ImprimirResposta Lib "CONVECF.DLL" (ByRef path As String, ByRef MeioPag As String, ByRef Travar As String) As Integer
    Declare Function ECF_TEF_FechaRelatorio Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_TEF_EsperarArquivo Lib "CONVECF.DLL" (ByRef path As String, ByRef Tempo As String, ByRef Travar As String) As Integer
    Declare Function ECF_RelatorioGerencialTEF Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    Declare Function ECF_RelatorioGerencial Lib "CONVECF.dll" (ByRef Texto As String) As Integer
    Declare Function ECF_UsaRelatorioGerencialMFDTEF Lib "CONVECF.DLL" (ByRef Texto As String) As Integer
    Declare Function ECF_StatusRelatorioGerencial Lib "CONVECF.DLL" (ByRef Indic As String) As Integer
    ''' <summary>
    ''' These readers identify the printer and its owner, firmware, register number and reduction
    ''' data.
    ''' </summary>
    Declare Function ECF_MarcaModeloTipoImpressoraMFD Lib "CONVECF.DLL" (ByRef Marca As String, ByRef Modelo As String, ByRef Tipo As String) As Integer
    Declare Function ECF_NumeroSubstituicoesProprietario Lib "CONVECF.DLL" (ByRef Proprietario As String) As Integer
    Declare Function ECF_VersaoFirmware Lib "CONVECF.DLL" (ByRef Versao As String) As Integer
    Declare Function ECF_NumeroCaixa Lib "CONVECF.DLL" (ByRef Caixa As String) As Integer
    Declare Function ECF_DadosReducaoMFD Lib "CONVECF.DLL" (ByRef CRZ As String, ByRef Dados As String) As Integer
    Declare Function ECF_VendaBruta Lib "CONVECF.DLL" (ByRef VendaBruta As String) As Integer
    ''' <summary>
    ''' The Registry_ calls read or change the driver's own stored settings through ByRef strings.
    ''' </summary>
    Declare Function ECF_Registry_AplMensagem1 Lib "CONVECF.DLL" (ByRef apl As String) As Integer
    Declare Function ECF_Registry_AplMensagem2 Lib "CONVECF.DLL" (ByRef apl As String) As Integer
    Declare Function ECF_Registry_Path Lib "CONVECF.DLL" (ByRef path As String) As Integer
    Declare Function ECF_Registry_PathMFD Lib "CONVECF.DLL" (ByRef path As String) As Integer
    ''' <summary>
    ''' Fiscal memory readings are selected by date range or by reduction range. The tipo or Flag
    ''' string picks the output form the driver offers.
    ''' </summary>
    Declare Function ECF_LeituraMemoriaFiscalSerialDataMFD Lib "CONVECF.DLL" (ByRef cDatai As String, ByRef cDataf As String, ByRef Flag As String) As Integer
    Declare Function ECF_LeituraMemoriaFiscalSerialData Lib "CONVECF.DLL" (ByRef cDatai As String, ByRef cDataf As String, ByRef tipo As String) As Integer
    Declare Function ECF_LeituraMemoriaFiscalSerialReducaoMFD Lib "CONVECF.DLL" (ByRef cDatai As String, ByRef cDataf As String, ByRef Flag As String) As Integer
    Declare Function ECF_LeituraMemoriaFiscalSerialReducao Lib "CONVECF.dll" (ByRef ReducaoInicial As String, ByRef ReducaoFinal As String, ByRef tipo As String) As Integer
    Declare Function ECF_LeituraMemoriaFiscalDataMFD Lib "CONVECF.DLL" (ByRef cDatai As String, ByRef cDataf As String, ByRef tipo As String) As Integer
    Declare Function ECF_LeituraMemoriaFiscalReducaoMFD Lib "CONVECF.DLL" (ByRef cCRZi As String, ByRef cCRZf As String, ByRef tipo As String) As Integer
    ''' <summary>
    ''' The download and format calls write files whose names and paths are passed in as text.
    ''' </summary>
    Declare Function ECF_DownloadMF Lib "CONVECF.DLL" (ByRef nome As String) As Integer
    Declare Function ECF_DownloadMFD Lib "CONVECF.DLL" (ByRef nome As String, ByRef tipo As String, ByRef inicio As String, ByRef fim As String, ByRef usuario As String) As Integer
    Declare Function ECF_FormatoDadosMFD Lib "CONVECF.DLL" (ByRef Origem As String, ByRef Destino As String, ByRef Formato As String, ByRef Tipo As String, ByRef Inicio As String, ByRef Fim As String, ByRef Usuario As String) As Integer
    ''' <summary>
    ''' This call changes one named driver setting, passing both the key name and the value as text.
    ''' </summary>
    Declare Function ECF_Registry_AlteraRegistry Lib "CONVECF.dll" (ByRef NomeChave As String, ByRef ValorChave As String) As Integer
    Declare Function ECF_ReproduzirMemoriaFiscalMFD Lib "CONVECF.DLL" (ByRef Tipo As String, ByRef Inicio As String, ByRef Fim As String, ByRef Binario As String, ByRef Arquivo As String) As Integer
    Declare Function ECF_GeraRegistrosCAT52MFD Lib "CONVECF.DLL" (ByRef Binario As String, ByRef Data As String) As Integer
    Declare Function ECF_ProgramaRelatoriosGerenciais Lib "CONVECF.DLL" (ByRef NomeRelatorio As String) As Integer
    Declare Function ECF_CodigoBarrasEAN13MFD Lib "CONVECF.DLL" (ByRef Codigo As String) As Integer
    ''' <summary>
    ''' Bar code layout is given as five integers passed by value. It is set separately from
    ''' printing an EAN-13 code.
    ''' </summary>
    Declare Function ECF_ConfiguraCodigoBarrasMFD Lib "CONVECF.DLL" (ByVal Altura As Integer, ByVal Largura As Integer, ByVal PosicaoCaracteres As Integer, ByVal Fonte As Integer, ByVal Margem As Integer) As Integer
    Declare Function ECF_RetornaCNFNV Lib "CONVECF.DLL" (ByRef Recebimento As String) As Integer
    Declare Function ECF_RetornaCNFV Lib "CONVECF.DLL" (ByRef Vinculado As String) As Integer
    ''' <summary>
    ''' Each RetornaXXX call returns one printer counter as text under the name used by the driver.
    ''' </summary>
    Declare Function ECF_RetornaCOO Lib "CONVECF.DLL" (ByRef COO As String) As Integer
    Declare Function ECF_RetornaCRO Lib "CONVECF.DLL" (ByRef cro As String) As Integer
    Declare Function ECF_RetornaCRZ Lib "CONVECF.DLL" (ByRef crz As String) As Integer
    Declare Function ECF_RetornaGNF Lib "CONVECF.DLL" (ByRef gnf As String) As Integer
    Declare Function ECF_ImprimeConfiguracoesImpressora Lib "CONVECF.DLL" () As Integer
    ''' <summary>
    ''' Daylight-saving state set by this call shows up as bit 4 in the flags word decoded by
    ''' Sweda_Verifica_Flags.
    ''' </summary>
    Declare Function ECF_ProgramaHorarioVerao Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_VerificaHorarioVerao Lib "CONVECF.DLL" (ByRef verao As String) As Integer
    Declare Function ECF_CancelaAcrescimoDescontoItemMFD Lib "CONVECF.DLL" (ByRef cFlag As String, ByRef cItem As String) As Integer
    Declare Function ECF_CancelaRecebimentoNaoFiscalMFD Lib "CONVECF.DLL" (ByRef CGC As String, ByRef Nome As String, ByRef Endereco As String) As Integer
    ''' <summary>
    ''' Truncation and rounding are switched by two calls with no parameters.
    ''' </summary>
    Declare Function ECF_ProgramaTruncamento Lib "CONVECF.DLL" () As Integer
    Declare Function ECF_ProgramaArredondamento Lib "CONVECF.DLL" () As Integer

#Region "Start"
    ''' <summary>
    ''' Turns the outcome of the last driver command into a message box and a log line. Returns True
    ''' only when iSt1 and iSt2 are zero and iRetorno is no listed error. The values it reads
    ''' (iRetorno, iAck, iSt1, iSt2, iSt3) are not local to this routine: the caller must store the
    ''' command's return code in iRetorno before calling. This routine also overwrites the four status values and changes
    ''' iSt1 and iSt2.
    ''' </summary>
    Function Sweda_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean
        ' cRetorno holds the iRetorno text, cRetorno2 the St3 text, cRetorno3 the ack or St1 text
        ' and cRetorno4 the St2 text. Each starts empty so that an absent condition leaves a blank
        ' line in the box.
        Dim cRetorno As String = ""
        Dim cRetorno2 As String = ""
        Dim cRetorno3 As String = ""
        Dim cRetorno4 As String = ""

        ' The driver call's own return value is discarded. It replaces all four shared status
        ' values, so whatever they held before is lost and the check reflects only the printer's
        ' latest answer.
        ECF_RetornoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

        ' Only the listed codes produce text. A return of 1, or any value not listed, leaves
        ' cRetorno empty. For example, iRetorno = 0 with clean status still fails with the
        ' communication error message, while iRetorno = 1 with St1 = St2 = 0 returns True.
        Select Case iRetorno
            Case -30 : cRetorno = "Função não compatível com a impressora."
            Case -27 : cRetorno = "Status do ECF Diferente de 6,0,0,0 (iAck,iSt1,iSt2 e ST3)"
            Case -24 : cRetorno = "Forma de Pagamento não Programada"
            Case -11 : cRetorno = "Existe um Documento Aberto "
            Case -8 : cRetorno = "Erro ao Criar ou Gravar no Arquivo iRetorno.TXT."
            Case -6 : cRetorno = "O Mês Selecionado Ainda não Está Terminado."
            Case -2 : cRetorno = "Parâmetro Inválido. "
            Case 0 : cRetorno = "Erro de comunicação"
            Case 1 'Tudo ok
        End Select

        ' St1, St2 and a listed iRetorno error decide the result. If all are clear the function
        ' returns True with no message, even when iSt3 is non-zero.
        If iSt1 <> 0 Or iSt2 <> 0 Or cRetorno <> "" Then
            ' An ack other than 6 is noted first, but any set St1 bit assigns cRetorno3 again
            ' below, so the ack text survives only when St1 is 0. For example, iAck = 21, iSt1 =
            ' 0, iSt2 = 1 shows the ack line plus the St2 line.
            If iAck <> 6 Then cRetorno3 = "PROBLEMAS AO ENVIAR COMANDO"
            ' The ElseIf chain reports only the highest set bit and clears just that bit. For
            ' example, iSt1 = 66 (64 + 2) shows the paper running out text and leaves iSt1 at 2,
            ' with no text for the open coupon bit.
            If iSt1 >= 128 Then
                cRetorno3 = "FIM DE PAPEL TROCAR BUBINA"
                iSt1 = iSt1 - 128
            ElseIf iSt1 >= 64 Then
                cRetorno3 = "O PAPEL ESTA TERMINANDO - VERIFICAR PAPEL"
                iSt1 = iSt1 - 64
            ElseIf iSt1 >= 32 Then
                cRetorno3 = "ERRO NO RELOGIO INTERNO DO ECF"
                iSt1 = iSt1 - 32
            ElseIf iSt1 >= 16 Then
                cRetorno3 = "IMPRESSORA EM ERROR - DESLIGUE E LIGUE O ECF"
                iSt1 = iSt1 - 16
            ElseIf iSt1 >= 8 Then
                cRetorno3 = "ERRO NO ENVIO DO COMANDO - FAVOR REPETIR A OPERAÇÃO"
                iSt1 = iSt1 - 8
            ElseIf iSt1 >= 4 Then
                cRetorno3 = "COMANDO INEXISTENTE"
                iSt1 = iSt1 - 4
            ElseIf iSt1 >= 2 Then
                cRetorno3 = "CUPOM FISCAL ABERTO - CANCELE OU TERMINE A VENDA"
                iSt1 = iSt1 - 2
            ElseIf iSt1 >= 1 Then
                cRetorno3 = "PARAMETRO INVALIDO"
                iSt1 = iSt1 - 1
            End If

            ' St2 is decoded the same way, highest set bit only, into cRetorno4, so the St1 text
            ' in cRetorno3 is kept beside it.
            If iSt2 >= 128 Then
                cRetorno4 = "TIPO DE CMD INVALIDO - ABRIR CHAMADO"
                iSt2 = iSt2 - 128
            ElseIf iSt2 >= 64 Then
                cRetorno4 = "MEMORIA FISCAL CHEIA CHAMAR ASSITÊNCIA TECNICA"
                iSt2 = iSt2 - 64
            ElseIf iSt2 >= 32 Then
                cRetorno4 = "ERRO DE CMOS DO ECF CHAMAR ASSINTECIA TECNICA"
                iSt2 = iSt2 - 32
            ElseIf iSt2 >= 16 Then
                cRetorno4 = "ALIQUOTA NÃO PROGRAMADA"
                iSt2 = iSt2 - 16
            ElseIf iSt2 >= 8 Then
                cRetorno4 = "CAPACIDADE DE ALIQUOTA LOTADA "
                iSt2 = iSt2 - 8
            ElseIf iSt2 >= 4 Then
                cRetorno4 = "CANCELAMENTO NÃO PERMITIDO PELO ECF"
                iSt2 = iSt2 - 4
            ElseIf iSt2 >= 2 Then
                cRetorno4 = "CGC/IE NÃO PROGRAMADOS CHAMAR ASSITENCIA TECNICA"
                iSt2 = iSt2 - 2
            ElseIf iSt2 >= 1 Then
                cRetorno4 = "COMANDO NÃO EXECUTADO -  VERIFIQUE STATUS DA IMPRESSORA"
                iSt2 = iSt2 - 1
            End If

            ' St3 is a plain code, not a bit set. Codes 0 and anything outside 1 to 104 leave
            ' cRetorno2 empty, and appending to an empty string is the same as assigning it.
            Select Case iSt3
                Case 1 : cRetorno2 &= "COMANDO INVÁLIDO"
                Case 2 : cRetorno2 &= "ERRO DESCONHECIDO"
                Case 3 : cRetorno2 &= "NÚMERO DE PARÂMETRO INVÁLIDO"
                Case 4 : cRetorno2 &= "TIPO DE PARÂMETRO INVÁLIDO"
                Case 5 : cRetorno2 &= "TODAS ALÍQUOTAS JÁ PROGRAMADAS"
                Case 6 : cRetorno2 &= "TOTALIZADOR NÃO FISCAL JÁ PROGRAMADO"
                Case 7 : cRetorno2 &= "CUPOM FISCAL ABERTO"
                Case 8 : cRetorno2 &= "CUPOM FISCAL FECHADO"
                Case 9 : cRetorno2 &= "ECF OCUPADO"
                Case 10 : cRetorno2 &= "IMPRESSORA EM ERRO"
                Case 11 : cRetorno2 &= "IMPRESSORA SEM PAPEL"
                Case 12 : cRetorno2 &= "IMPRESSORA COM CABEÇA LEVANTADA"
                Case 13 : cRetorno2 &= "IMPRESSORA OFF LINE"
                Case 14 : cRetorno2 &= "ALÍQUOTA NÃO PROGRAMADA"
                Case 15 : cRetorno2 &= "TERMINADOR DE STRING FALTANDO"
                Case 16 : cRetorno2 &= "ACRÉSCIMO OU DESCONTO MAIOR QUE O TOTAL DO CUPOM FISCAL"
                Case 17 : cRetorno2 &= "CUPOM FISCAL SEM ITEM VENDIDO"
                Case 18 : cRetorno2 &= "COMANDO NÃO EFETIVADO"
                Case 19 : cRetorno2 &= "SEM ESPAÇO PARA NOVAS FORMAS DE PAGAMENTO"
                Case 20 : cRetorno2 &= "FORMA DE PAGAMENTO NÃO PROGRAMADA"
                Case 21 : cRetorno2 &= "ÍNDICE MAIOR QUE NÚMERO DE FORMA DE PAGAMENTO"
                Case 22 : cRetorno2 &= "FORMAS DE PAGAMENTO ENCERRADAS"
                Case 23 : cRetorno2 &= "CUPOM NÃO TOTALIZADO"
                Case 24 : cRetorno2 &= "COMANDO MAIOR QUE 7Fh (127d)"
                Case 25 : cRetorno2 &= "CUPOM FISCAL ABERTO E SEM ÍTEM"
                Case 26 : cRetorno2 &= "CANCELAMENTO NÃO IMEDIATAMENTE APÓS"
                Case 27 : cRetorno2 &= "CANCELAMENTO JÁ EFETUADO"
                Case 28 : cRetorno2 &= "COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO OU JÁ EMITIDO"
                Case 29 : cRetorno2 &= "MEIO DE PAGAMENTO NÃO PERMITE TEF"
                Case 30 : cRetorno2 &= "SEM COMPROVANTE NÃO FISCAL ABERTO"
                Case 31 : cRetorno2 &= "COMPROVANTE DE CRÉDITO OU DÉBITO JÁ ABERTO"
                Case 32 : cRetorno2 &= "REIMPRESSÃO NÃO PERMITIDA"
                Case 33 : cRetorno2 &= "COMPROVANTE NÃO FISCAL JÁ ABERTO"
                Case 34 : cRetorno2 &= "TOTALIZADOR NÃO FISCAL NÃO PROGRAMADO"
                Case 35 : cRetorno2 &= "CUPOM NÃO FISCAL SEM ÍTEM VENDIDO"
                Case 36 : cRetorno2 &= "ACRÉSCIMO E DESCONTO MAIOR QUE TOTAL CNF"
                Case 37 : cRetorno2 &= "MEIO DE PAGAMENTO NÃO INDICADO"
                Case 38 : cRetorno2 &= "MEIO DE PAGAMENTO DIFERENTE DO TOTAL DO RECEBIMENTO"
                Case 39 : cRetorno2 &= "NÃO PERMITIDO MAIS DE UMA SANGRIA OU SUPRIMENTO"
                Case 40 : cRetorno2 &= "RELATÓRIO GERENCIAL JÁ PROGRAMADO"
                Case 41 : cRetorno2 &= "RELATÓRIO GERENCIAL NÃO PROGRAMADO"
                Case 42 : cRetorno2 &= "RELATÓRIO GERENCIAL NÃO PERMITIDO"
                Case 43 : cRetorno2 &= "MFD NÃO INICIALIZADA"
                Case 44 : cRetorno2 &= "MFD AUSENTE"
                Case 45 : cRetorno2 &= "MFD SEM NÚMERO DE SÉRIE"
                Case 46 : cRetorno2 &= "MFD JÁ INICIALIZADA"
                Case 47 : cRetorno2 &= "MFD LOTADA"
                Case 48 : cRetorno2 &= "CUPOM NÃO FISCAL ABERTO"
                Case 49 : cRetorno2 &= "MEMÓRIA FISCAL DESCONECTADA"
                Case 50 : cRetorno2 &= "MEMÓRIA FISCAL SEM NÚMERO DE SÉRIE DA MFD"
                Case 51 : cRetorno2 &= "MEMÓRIA FISCAL LOTADA"
                Case 52 : cRetorno2 &= "DATA INICIAL INVÁLIDA"
                Case 53 : cRetorno2 &= "DATA FINAL INVÁLIDA"
                Case 54 : cRetorno2 &= "CONTADOR DE REDUÇÃO Z INICIAL INVÁLIDO"
                Case 55 : cRetorno2 &= "CONTADOR DE REDUÇÃO Z FINAL INVÁLIDO"
                Case 56 : cRetorno2 &= "ERRO DE ALOCAÇÃO"
                Case 57 : cRetorno2 &= "DADOS DO RTC INCORRETOS"
                Case 58 : cRetorno2 &= "DATA ANTERIOR AO ÚLTIMO DOCUMENTO EMITIDO"
                Case 59 : cRetorno2 &= "FORA DE INTERVENÇÃO TÉCNICA"
                Case 60 : cRetorno2 &= "EM INTERVENÇÃO TÉCNICA"
                Case 61 : cRetorno2 &= "ERRO NA MEMÓRIA DE TRABALHO"
                Case 62 : cRetorno2 &= "JÁ HOUVE MOVIMENTO NO DIA"
                Case 63 : cRetorno2 &= "BLOQUEIO POR RZ"
                Case 64 : cRetorno2 &= "FORMA DE PAGAMENTO ABERTA"
                Case 65 : cRetorno2 &= "AGUARDANDO PRIMEIRO PROPRIETÁRIO"
                Case 66 : cRetorno2 &= "AGUARDANDO RZ"
                Case 67 : cRetorno2 &= "ECF OU LOJA IGUAL A ZERO"
                Case 68 : cRetorno2 &= "CUPOM ADICIONAL NÃO PERMITIDO"
                Case 69 : cRetorno2 &= "DESCONTO MAIOR QUE TOTAL VENDIDO EM ICMS"
                Case 70 : cRetorno2 &= "RECEBIMENTO NÃO FISCAL NULO NÃO PERMITIDO"
                Case 71 : cRetorno2 &= "ACRÉSCIMO OU DESCONTO MAIOR QUE TOTAL NÃO FISCAL"
                Case 72 : cRetorno2 &= "MEMÓRIA FISCAL LOTADA PARA NOVO CARTUCHO"
                Case 73 : cRetorno2 &= "ERRO DE GRAVAÇÃO NA MF"
                Case 74 : cRetorno2 &= "ERRO DE GRAVAÇÃO NA MFD"
                Case 75 : cRetorno2 &= "DADOS DO RTC ANTERIORES AO ÚLTIMO DOC ARMAZENADO"
                Case 76 : cRetorno2 &= "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR LEITURAS DA MFD"
                Case 77 : cRetorno2 &= "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR VERSAO DO SB"
                Case 78 : cRetorno2 &= "DESCRIÇÃO IGUAL A DEFAULT NÃO PERMITIDO"
                Case 79 : cRetorno2 &= "EXTRAPOLADO NÚMERO DE REPETIÇÕES PERMITIDAS"
                Case 80 : cRetorno2 &= "SEGUNDA VIA DO COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO"
                Case 81 : cRetorno2 &= "PARCELAMENTO FORA DA SEQUÊNCIA"
                Case 82 : cRetorno2 &= "COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
                Case 83 : cRetorno2 &= "TEXTO COM SEQUÊNCIA DE ESC INVÁLIDA"
                Case 84 : cRetorno2 &= "TEXTO COM SEQUÊNCIA DE ESC INCOMPLETA"
                Case 85 : cRetorno2 &= "VENDA COM VALOR NULO"
                Case 86 : cRetorno2 &= "ESTORNO DE VALOR NULO"
                Case 87 : cRetorno2 &= "FORMA DE PAGAMENTO DIFERENTE DO TOTAL DA SANGRIA"
                Case 88 : cRetorno2 &= "REDUÇÃO NÃO PERMITIDA EM INTERVENÇÃO TÉCNICA"
                Case 89 : cRetorno2 &= "AGUARDANDO RZ PARA ENTRADA EM INTERVENÇÃO TÉCNICA"
                Case 90 : cRetorno2 &= "FORMA DE PAGAMENTO COM VALOR NULO NÃO PERMITIDO"
                Case 91 : cRetorno2 &= "ACRÉSCIMO E DESCONTO MAIOR QUE VALOR DO ÍTEM"
                Case 92 : cRetorno2 &= "AUTENTICAÇÃO NÃO PERMITIDA"
                Case 93 : cRetorno2 &= "TIMEOUT NA VALIDAÇÃO"
                Case 94 : cRetorno2 &= "COMANDO NÃO EXECUTADO EM IMPRESSORA BILHETE DE PASSAGEM"
                Case 95 : cRetorno2 &= "COMANDO NÃO EXECUTADO EM IMPRESSORA DE CUPOM FISCAL"
                Case 96 : cRetorno2 &= "CUPOM NÃO FISCAL FECHADO"
                Case 97 : cRetorno2 &= "PARÂMETRO NÃO ASCII EM CAMPO ASCII"
                Case 98 : cRetorno2 &= "PARÂMETRO NÃO ASCII NUMÉRICO EM CAMPO ASCII NUMÉRICO"
                Case 99 : cRetorno2 &= "TIPO DE TRANSPORTE INVÁLIDO"
                Case 100 : cRetorno2 &= "DATA E HORA INVÁLIDA"
                Case 101 : cRetorno2 &= "SEM RELATÓRIO GERENCIAL OU COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
                Case 102 : cRetorno2 &= "NÚMERO DO TOTALIZADOR NÃO FISCAL INVÁLIDO"
                Case 103 : cRetorno2 &= "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO"
                Case 104 : cRetorno2 &= "ACRÉSCIMO OU DESCONTO EM SANGRIA OU SUPRIMENTO NÃO PERMITIDO"

            End Select

            ' The box always has five lines in the same order: the iRetorno text, the St3 text,
            ' the St1 text, the St2 text, then the function name. An empty part leaves a blank line
            ' so the order stays fixed.
            MsgBox(cRetorno & CrLf & cRetorno2 & CrLf & cRetorno3 & CrLf & cRetorno4 & CrLf & "Função: " & Ds_Funcao, _
                MsgBoxStyle.Critical, My.Application.Info.Title)

            ' Only the St3 text reaches the log label, so when St3 is 0 the label is set to an
            ' empty string even though a box was shown.
            My.Forms.frm_ConfigECF_PDV.lb_Log.Text = cRetorno2

            ' False is returned after the box, and the status values stay in their decremented
            ' state.
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Decodes St1 and St2 in the same highest-bit-first way as Sweda_Verifica_iRetorno_Impressora,
    ''' but shows each finding in its own box and returns nothing. It neither reads iRetorno nor
    ''' looks at St3, so the caller cannot tell from it whether the command worked. At most three
    ''' boxes appear: ack, St1 and St2.
    ''' </summary>
    Sub Sweda_Verifica_ST(ByVal Ds_Funcao As String)

        ' This refreshes the shared status values in the same way as the function above, so it too
        ' must run right after the command it reports on.
        ECF_RetornoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

        ' With both status bytes at 0 no box is shown at all, even if the ack is not 6.
        If iSt1 <> 0 Or iSt2 <> 0 Then
            If iAck <> 6 Then MsgBox("PROBLEMAS AO ENVIAR COMANDO" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
            ' As above, only the top set bit produces a box. For example, iSt1 = 130 (128 + 2)
            ' shows the end of paper box only and leaves iSt1 at 2.
            If iSt1 >= 128 Then
                MsgBox("FIM DE PAPEL TROCAR BUBINA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 128
            ElseIf iSt1 >= 64 Then
                MsgBox("O PAPEL ESTA TERMINANDO - VERIFICAR PAPAL" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 64
            ElseIf iSt1 >= 32 Then
                MsgBox("ERRO NO RELOGIO INTERNO DO ECF" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 32
            ElseIf iSt1 >= 16 Then
                MsgBox("IMPRESSORA EM ERROR - DESLIGUE E LIGUE O ECF" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 16
            ElseIf iSt1 >= 8 Then
                MsgBox("ERRO NO ENVIO DO COMANDO - FAVOR REPETIR A OPERAÇÃO" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 8
            ElseIf iSt1 >= 4 Then
                MsgBox("COMANDO INEXISTENTE" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 4
            ElseIf iSt1 >= 2 Then
                MsgBox("CUPOM FISCAL ABERTO - CANCELE OU TERMINE A VENDA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 2
            ElseIf iSt1 >= 1 Then
                MsgBox("PARAMETRO INVALIDO" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt1 = iSt1 - 1
            End If

            ' St2 is decoded independently of St1, so a command can produce one St1 box followed
            ' by one St2 box.
            If iSt2 >= 128 Then
                MsgBox("TIPO DE CMD INVALIDO - ABRIR CHAMADO" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 128
            ElseIf iSt2 >= 64 Then
                MsgBox("MEMORIA FISCAL CHEIA CHAMAR ASSITÊNCIA TECNICA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 64
            ElseIf iSt2 >= 32 Then
                MsgBox("ERRO DE CMOS DO ECF CHAMAR ASSINTECIA TECNICA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 32
            ElseIf iSt2 >= 16 Then
                MsgBox("ALIQUOTA NÃO PROGRAMADA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 16
            ElseIf iSt2 >= 8 Then
                MsgBox("CAPACIDADE DE ALIQUOTA LOTADA " & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 8
            ElseIf iSt2 >= 4 Then
                MsgBox("CANCELAMENTO NÃO PERMITIDO PELO ECF" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 4
            ElseIf iSt2 >= 2 Then
                MsgBox("CGC/IE NÃO PROGRAMADOS CHAMAR ASSITENCIA TECNICA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 2
            ElseIf iSt2 >= 1 Then
                MsgBox("COMANDO NÃO EXECULTADO -  VERIFIQUE STATUS DA IMPRESSORA" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                iSt2 = iSt2 - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the fiscal flags word and shows a separate critical box for each tested bit, including
    ''' informational ones such as daylight saving. Bits 64 and 16 have no test of their own, and
    ''' the result is neither returned nor stored apart from iRetorno.
    ''' </summary>
    Sub Sweda_Verifica_Flags(ByVal Ds_Funcao As String)
        Dim Fg As Integer
        Try
            ' The flags call's return code replaces the shared iRetorno and is not checked. Fg
            ' starts at 0, so if the driver writes nothing, no box is shown.
            iRetorno = ECF_FlagsFiscais(Fg)

            ' The tests run from the highest bit down, subtracting each bit as it is reported, and
            ' each If is separate, so several boxes can follow one another. For example, Fg = 41
            ' (32 + 8 + 1) gives the cancel, Z reduction and open coupon boxes in that order.
            If Fg >= 128 Then
                MsgBox("Memória Fiscal Lotada" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 128
            End If
            If Fg >= 32 Then
                MsgBox("Permite o Cancelamento do Cupom" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 32
            End If
            If Fg >= 8 Then
                MsgBox("Já houve Redução 'Z' no dia" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 8
            End If
            If Fg >= 4 Then
                MsgBox("Horário de Verão Selecionado" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 4
            End If
            If Fg >= 2 Then
                MsgBox("Fechamento de Formas de Pagamento Iniciado" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 2
            End If
            If Fg >= 1 Then
                MsgBox("Cupom Fiscal Aberto" & CrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 1
            End If
        Catch ex As Exception
            ' Exceptions are reported only by their message through Trata_Erros. This includes the
            ' loader errors raised when the DLL or an export cannot be found.
            Trata_Erros(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True, after showing a box, when the fiscal flags value has bit 8 set, which the
    ''' message reports as a Z reduction already done. Otherwise it returns False without a message.
    ''' </summary>
    Function Sweda_Verifica_ReducaoZ() As Boolean
        ' Fg starts at 0, so a call that leaves it untouched reads as no reduction done.
        Dim Fg As Integer
        Try
            ' As in Sweda_Verifica_Flags, the shared iRetorno is replaced by the flags call's
            ' return code, which is not examined here.
            iRetorno = ECF_FlagsFiscais(Fg)

            ' Only the Z-reduction bit (8) of the flags value is tested.
            If (Fg And 8) <> 0 Then
                MsgBox("Já houve Redução 'Z'.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Fg = Fg - 8
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After Trata_Erros the function reaches End Function with no Return, so it yields the
            ' Boolean default False. A caller then sees the same result as for no reduction done.
            Trata_Erros(ex.Message)

        End Try
    End Function

#End Region
End Module
