' Declares the native entry points of sign_bema.dll, BEMAMFD2.DLL and BEMAFI32.DLL that drive the
' fiscal printer, and turns their integer results and status bytes into message boxes for the
' user. Pririro_Verifica_iRetorno_Impressora is the main check: it refreshes the shared iRetorno
' with a printer-state query and filters that code through AnalisarIRetorno. It then re-reads ACK,
' ST1, ST2 and ST3 and hands each nonzero byte to its own analyser, stopping at the first one that
' reports a problem. The two _OLD variants instead read whatever iRetorno the caller's last
' command left and decode the status bytes themselves. Each checker returns True to let the caller
' continue and False after it has shown its message.
Imports System.Runtime.InteropServices

Module Pririro_ECF
  Public EAD As String

#Region "Funções regulares da biblioteca"

  ''' <summary>
  ''' Entry points of sign_bema.dll. No CharSet modifier is given here or on any other Declare in
  ''' this module, so every String argument is marshaled as ANSI text. Arguments bind by position,
  ''' so the parameter order must match the native signature exactly.
  ''' </summary>
  Declare Function generateEAD Lib "sign_bema.dll" (
ByVal NomeArq As String,
ByVal ChavePublica As String,
ByVal ChavePrivada As String,
ByVal EAD As String,
ByVal Sign As Integer) As Integer

  Declare Function validateFile Lib "sign_bema.dll" (
      ByVal NomeArq As String,
      ByVal ChavePublica As String,
      ByVal ChavePrivada As String) As Integer

  Declare Function genkkey Lib "sign_bema.dll" (
      ByVal ChavePublica As String,
      ByVal ChavePrivada As String) As Integer
#End Region

#Region "Declarações de funções do arquivo de bibliotecas"

  ''' <summary>
  ''' Takes 28 String arguments: six named ones, cPAR1, cCMD and cPAR2 to cPAR21. Because Declare
  ''' binds by position, adding or reordering a parameter shifts every later argument the library
  ''' receives.
  ''' </summary>
  Declare Function BemaGeraRegistrosTipoE Lib "BEMAMFD2.DLL" (
      ByVal cArqMFD As String,
      ByVal cArqTXT As String,
      ByVal cDataInicial As String,
      ByVal cDataFim As String,
      ByVal cRazao As String,
      ByVal cEndereco As String,
      ByVal cPAR1 As String,
      ByVal cCMD As String,
      ByVal cPAR2 As String,
      ByVal cPAR3 As String,
      ByVal cPAR4 As String,
      ByVal cPAR5 As String,
      ByVal cPAR6 As String,
      ByVal cPAR7 As String,
      ByVal cPAR8 As String,
      ByVal cPAR9 As String,
      ByVal cPAR10 As String,
      ByVal cPAR11 As String,
      ByVal cPAR12 As String,
      ByVal cPAR13 As String,
      ByVal cPAR14 As String,
      ByVal cPAR15 As String,
      ByVal cPAR16 As String,
      ByVal cPAR17 As String,
      ByVal cPAR18 As String,
      ByVal cPAR19 As String,
      ByVal cPAR20 As String,
      ByVal cPAR21 As String) As Integer

  ''' <summary>
  ''' The Integer result of these BEMAFI32.DLL calls is what callers store in the shared iRetorno.
  ''' AnalisarIRetorno and the _OLD checkers read 1 as success and 0 or their listed negative values
  ''' as errors.
  ''' </summary>
  Declare Function Pririro_FI_EspelhoMFD Lib "BEMAFI32.DLL" (
  ByVal cNomeArquivoDestino As String,
  ByVal cDadoInicial As String,
  ByVal cDadoFinal As String,
  ByVal cTipoDownload As String,
  ByVal cUsuario As String,
  ByVal cChavePublica As String,
  ByVal cChavePrivada As String) As Integer

  Declare Function Pririro_FI_ModeloImpressora Lib "BEMAFI32.DLL" (
      ByVal ModeloImpressora As String) As Integer

  Declare Function Pririro_FI_AcionaGuilhotinaMFD Lib "BEMAFI32.DLL" (
      ByVal iTipoCorte As Integer) As Integer

  Declare Function Pririro_FI_VersaoFirmwareCV0909 Lib "BEMAFI32.DLL" (
      ByVal VersaoFirmware As String) As Integer

  ''' <summary>
  ''' The ByRef Integers are passed as pointers, so the library fills the caller's ACK, ST1 and ST2
  ''' variables directly. Pririro_VerificaRetornoImpressora_OLD and
  ''' Pririro_VerificaRetornoImpressora_OLD2 read the status bytes back through this call.
  ''' </summary>
  Declare Function Pririro_FI_RetornoImpressora Lib "BEMAFI32.DLL" (
      ByRef ACK As Integer,
      ByRef ST1 As Integer,
      ByRef ST2 As Integer) As Integer

  ''' <summary>
  ''' Same as Pririro_FI_RetornoImpressora with a fourth ByRef byte, ST3.
  ''' Pririro_Verifica_iRetorno_Impressora reads all four through this call before dispatching them
  ''' to the analysers.
  ''' </summary>
  Declare Function Pririro_FI_RetornoImpressoraMFD Lib "BEMAFI32.DLL" (
      ByRef ACK As Integer,
      ByRef ST1 As Integer,
      ByRef ST2 As Integer,
      ByRef ST3 As Integer) As Integer

  Declare Function Pririro_FI_DataMovimentoUltimaReducaoMFD Lib "BEMAFI32.DLL" (
      ByVal cData As String) As Integer

  Declare Function Pririro_FI_VerificaZPendente Lib "BEMAFI32.DLL" (
      ByVal StatusRZ As String) As Integer

  Declare Function Pririro_FI_ProgramaIdAplicativoMFD Lib "BEMAFI32.DLL" (
      ByVal NomeAplicativo As String) As Integer

  Declare Function Pririro_FI_ImprimeConfiguracoesImpressora Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_InicioFimGTsMFD Lib "BEMAFI32.DLL" (
    ByVal cGTIni As String,
    ByVal cGTFim As String) As Integer

  ''' <summary>
  ''' Mixes String and Integer parameters. The two Integer positions (iTipoGeracao, iUnicoArquivo)
  ''' are passed by value as 32-bit numbers, not as text.
  ''' </summary>
  Declare Function Pririro_FI_ArquivoMFDPath Lib "BEMAFI32.DLL" (
  ByVal cNomeArquivoOrigem As String,
  ByVal cNomeArquivoDestino As String,
  ByVal cDadoInicial As String,
  ByVal cDadoFinal As String,
  ByVal cTipoDownload As String,
  ByVal cUsuario As String,
  ByVal iTipoGeracao As Integer,
  ByVal cChavePublica As String,
  ByVal cChavePrivada As String,
  ByVal iUnicoArquivo As Integer) As Integer

  Declare Function Pririro_FI_DownloadMF Lib "BEMAFI32.DLL" (
    ByVal Arquivo As String) As Integer

  Declare Function Pririro_FI_DownloadMFD Lib "BEMAFI32.DLL" (
      ByVal Arquivo As String,
      ByVal TipoDownload As String,
      ByVal ParametroInicial As String,
      ByVal ParametroFinal As String,
      ByVal UsuarioECF As String) As Integer

  Declare Function Pririro_FI_ConfiguraCodigoBarrasMFD Lib "BEMAFI32.DLL" (
      ByVal Altura As Integer,
      ByVal Largura As Integer,
      ByVal PosicaoCaracteres As Integer,
      ByVal Fonte As Integer,
      ByVal Margem As Integer) As Integer

  Declare Function Pririro_FI_CodigoBarrasEAN13MFD Lib "BEMAFI32.DLL" (
      ByVal Codigo As String) As Integer

  Declare Function Pririro_FI_DataHoraGravacaoUsuarioSWBasicoMFAdicional Lib "BEMAFI32.DLL" (
      ByVal dataUsuario As String,
      ByVal dataSWBasico As String,
      ByVal ByValMFAdicional As String) As Integer

  Declare Function Pririro_FI_FormatoDadosMFD Lib "BEMAFI32.DLL" (
      ByVal ArquivoOrigem As String,
      ByVal ArquivoDestino As String,
      ByVal TipoFormato As String,
      ByVal TipoDownload As String,
      ByVal ParametroInicial As String,
      ByVal ParametroFinal As String,
      ByVal UsuarioECF As String) As Integer

  Declare Function Pririro_FI_UsaComprovanteNaoFiscalVinculado Lib "BEMAFI32.DLL" (
    ByVal Texto As String) As Integer

  Declare Function Pririro_FI_UsaComprovanteNaoFiscalVinculadoTEF Lib "BEMAFI32.DLL" (
      ByVal Texto As String) As Integer

  Declare Function Pririro_FI_RelatorioSintegraMFD Lib "BEMAFI32.DLL" (
      ByVal TipoRegistro As String,
      ByVal Arquivo As String,
      ByVal Mes As String,
      ByVal Ano As String,
      ByVal RazaoSocial As String,
      ByVal Endereco As String,
      ByVal Numero As String,
      ByVal Complemento As String,
      ByVal bairro As String,
      ByVal Cidade As String,
      ByVal CEP As String,
      ByVal Telefone As String,
      ByVal Fax As String,
      ByVal Contato As String) As Integer

  Declare Function Pririro_FI_VendaBruta Lib "BEMAFI32.DLL" (
      ByVal VendaBruta As String) As Integer

  Declare Function Pririro_FI_GeraRegistrosSpedCompletoMFD Lib "BEMAFI32.DLL" (
      ByVal cOrigem As String,
      ByVal cDestino As String,
      ByVal cDataInicial As String,
      ByVal cDataFinal As String,
      ByVal cPerfil As String,
      ByVal cCFOP As String,
      ByVal cCodObsLancFiscal As String,
      ByVal cAliquotaPis As String,
      ByVal cAliquotaCofins As String,
      ByVal cEmpresa As String,
      ByVal cCodMunicipioIBGE As String) As Integer

  Declare Function Pririro_FI_CancelaCupomCV0909 Lib "BEMAFI32.DLL" (
      ByVal cCOO As String) As Integer

  Declare Function Pririro_FI_NumeroSerieMFD Lib "BEMAFI32.DLL" (
          ByVal NumeroSerie As String) As Integer

  Declare Function Pririro_FI_DataHoraUltimoDocumentoMFD Lib "BEMAFI32.DLL" (
      ByVal cDataHora As String) As Integer

  Declare Function Pririro_FI_NumeroReducoes Lib "BEMAFI32.DLL" (
      ByVal NumeroReducoes As String) As Integer

  Declare Function Pririro_FI_DadosUltimaReducaoCV0909 Lib "BEMAFI32.DLL" (
      ByVal cDados As String) As Integer

  Declare Function Pririro_FI_ProgramaAliquota Lib "BEMAFI32.DLL" (
      ByVal Aliquota As String,
      ByVal ICMS_ISS As Integer) As Integer

  Declare Function Pririro_FI_ProgramaHorarioVerao Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms Lib "BEMAFI32.DLL" (
      ByVal Indice As Integer,
      ByVal Totalizador As String) As Integer

  Declare Function Pririro_FI_ProgramaArredondamento Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_ProgramaTruncamento Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_AbreCupom Lib "BEMAFI32.DLL" (
     ByVal CGC_CPF As String) As Integer

  ''' <summary>
  ''' Quantity and unit value travel as Strings, while CasasDecimais is the only numeric argument.
  ''' The library, not this module, interprets the text formats.
  ''' </summary>
  Declare Function Pririro_FI_VendeItem Lib "BEMAFI32.DLL" (
      ByVal Codigo As String,
      ByVal Descricao As String,
      ByVal Aliquota As String,
      ByVal TipoQuantidade As String,
      ByVal Quantidade As String,
      ByVal CasasDecimais As Integer,
      ByVal ValorUnitario As String,
      ByVal TipoDesconto As String,
      ByVal Desconto As String) As Integer

  Declare Function Pririro_FI_CancelaItemGenerico Lib "BEMAFI32.DLL" (
  ByVal NumeroItem As String) As Integer

  Declare Function Pririro_FI_CancelaCupom Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_IniciaFechamentoCupom Lib "BEMAFI32.DLL" (
      ByVal AcrescimoDesconto As String,
      ByVal TipoAcrescimoDesconto As String,
      ByVal ValorAcrescimoDesconto As String) As Integer

  Declare Function Pririro_FI_EfetuaFormaPagamento Lib "BEMAFI32.DLL" (
     ByVal FormaPagamento As String,
     ByVal ValorFormaPagamento As String) As Integer

  Declare Function Pririro_FI_TerminaFechamentoCupom Lib "BEMAFI32.DLL" (
      ByVal Mensagem As String) As Integer

  Declare Function Pririro_FI_LeituraX Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_ReducaoZ Lib "BEMAFI32.DLL" (
      ByVal Data As String,
      ByVal Hora As String) As Integer

  Declare Function Pririro_FI_RelatorioGerencial Lib "BEMAFI32.DLL" (
      ByVal cTexto As String) As Integer

  Declare Function Pririro_FI_FechaRelatorioGerencial Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_RecebimentoNaoFiscal Lib "BEMAFI32.DLL" (
      ByVal IndiceTotalizador As String,
      ByVal Valor As String,
      ByVal FormaPagamento As String) As Integer

  Declare Function Pririro_FI_AbreComprovanteNaoFiscalVinculado Lib "BEMAFI32.DLL" (
      ByVal FormaPagamento As String,
      ByVal Valor As String,
      ByVal NumeroCupom As String) As Integer

  Declare Function Pririro_FI_FechaComprovanteNaoFiscalVinculado Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_Sangria Lib "BEMAFI32.DLL" (
      ByVal Valor As String) As Integer

  Declare Function Pririro_FI_Suprimento Lib "BEMAFI32.DLL" (
      ByVal Valor As String,
      ByVal FormaPagamento As String) As Integer

  Declare Function Pririro_FI_SubTotal Lib "BEMAFI32.DLL" (
      ByVal SubTotal As String) As Integer

  Declare Function Pririro_FI_NumeroCupom Lib "BEMAFI32.DLL" (
      ByVal NumeroCupom As String) As Integer

  Declare Function Pririro_FI_CGC_IE Lib "BEMAFI32.DLL" (
      ByVal CGC As String,
      ByVal IE As String) As Integer

  Declare Function Pririro_FI_GrandeTotal Lib "BEMAFI32.DLL" (
      ByVal GrandeTotal As String) As Integer

  Declare Function Pririro_FI_NumeroOperacoesNaoFiscais Lib "BEMAFI32.DLL" (
      ByVal NumeroOperacoes As String) As Integer

  Declare Function Pririro_FI_ClicheProprietario Lib "BEMAFI32.DLL" (
      ByVal Cliche As String) As Integer

  ''' <summary>
  ''' Flag is ByRef, so the fiscal flags come back in the caller's Integer rather than in the return
  ''' value, which keeps the usual 1/0/negative result.
  ''' </summary>
  Declare Function Pririro_FI_FlagsFiscais Lib "BEMAFI32.DLL" (ByRef Flag As Integer) As Integer

  Declare Function Pririro_FI_DataHoraImpressora Lib "BEMAFI32.DLL" (
      ByVal Data As String,
      ByVal Hora As String) As Integer

  Declare Function Pririro_FI_VerificaTotalizadoresNaoFiscais Lib "BEMAFI32.DLL" (
      ByVal Totalizadores As String) As Integer

  Declare Function Pririro_FI_VerificaAliquotasIss Lib "BEMAFI32.DLL" (
      ByVal AliquotasIss As String) As Integer

  Declare Function Pririro_FI_VerificaFormasPagamento Lib "BEMAFI32.DLL" (
      ByVal Formas As String) As Integer

  Declare Function Pririro_FI_RetornoAliquotas Lib "BEMAFI32.DLL" (
      ByVal cAliquotas As String) As Integer

  Declare Function Pririro_FI_VersaoFirmware Lib "BEMAFI32.DLL" (
      ByVal VersaoFirmware As String) As Integer

  Declare Function Pririro_FI_AcionaGaveta Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_FechaPortaSerial Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_VerificaImpressoraLigada Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_RelatorioTipo60Mestre Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_AberturaDoDia Lib "BEMAFI32.DLL" (
      ByVal Valor As String,
      ByVal FormaPagamento As String) As Integer

  Declare Function Pririro_FI_AbreCupomMFD Lib "BEMAFI32.DLL" (
      ByVal CGC As String,
      ByVal Nome As String,
      ByVal Endereco As String) As Integer

  Declare Function Pririro_FI_ProgramaFormaPagamentoMFD Lib "BEMAFI32.DLL" (
      ByVal FormaPagto As String,
      ByVal OperacaoTef As String) As Integer

  Declare Function Pririro_FI_AcrescimoDescontoItemMFD Lib "BEMAFI32.DLL" (
      ByVal Item As String,
      ByVal AcrescimoDesconto As String,
      ByVal TipoAcrescimoDesconto As String,
      ByVal ValorAcrescimoDesconto As String) As Integer

  Declare Function Pririro_FI_NomeiaRelatorioGerencialMFD Lib "BEMAFI32.DLL" (
      ByVal Indice As String,
      ByVal Descricao As String) As Integer

  Declare Function Pririro_FI_CancelaRecebimentoNaoFiscalMFD Lib "BEMAFI32.DLL" (
      ByVal CGC As String,
      ByVal Nome As String,
      ByVal Endereco As String) As Integer

  Declare Function Pririro_FI_AbreRelatorioGerencialMFD Lib "BEMAFI32.DLL" (
      ByVal Indice As String) As Integer

  Declare Function Pririro_FI_VerificaTotalizadoresNaoFiscaisMFD Lib "BEMAFI32.DLL" (
      ByVal Totalizadores As String) As Integer

  Declare Function Pririro_FI_VerificaRelatorioGerencialMFD Lib "BEMAFI32.DLL" (
      ByVal Relatorios As String) As Integer

  Declare Function Pririro_FI_ContadorComprovantesCreditoMFD Lib "BEMAFI32.DLL" (
      ByVal Comprovantes As String) As Integer

  Declare Function Pririro_FI_ContadorRelatoriosGerenciaisMFD Lib "BEMAFI32.DLL" (
      ByVal Relatorios As String) As Integer

  Declare Function Pririro_FI_ContadorCupomFiscalMFD Lib "BEMAFI32.DLL" (
      ByVal CuponsEmitidos As String) As Integer

  Declare Function Pririro_FI_DadosUltimaReducaoMFD Lib "BEMAFI32.DLL" (
      ByVal DadosReducao As String) As Integer

  Declare Function Pririro_FI_DadosUltimaReducao Lib "BEMAFI32.DLL" (
      ByVal DadosReducao As String) As Integer

  Declare Function Pririro_FI_DataHoraReducao Lib "BEMAFI32.DLL" (
      ByVal Data As String,
      ByVal Hora As String) As Integer

  Declare Function Pririro_FI_LeituraMemoriaFiscalDataMFD Lib "BEMAFI32.DLL" (
      ByVal DataInicial As String,
      ByVal DataFinal As String,
      ByVal FlagLeitura As String) As Integer

  Declare Function Pririro_FI_LeituraMemoriaFiscalReducaoMFD Lib "BEMAFI32.DLL" (
      ByVal ReducaoInicial As String,
      ByVal ReducaoFinal As String,
      ByVal FlagLeitura As String) As Integer

  Declare Function Pririro_FI_LeituraMemoriaFiscalSerialDataMFD Lib "BEMAFI32.DLL" (
      ByVal DataInicial As String,
      ByVal DataFinal As String,
      ByVal FlagLeitura As String) As Integer

  Declare Function Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD Lib "BEMAFI32.DLL" (
      ByVal ReducaoInicial As String,
      ByVal ReducaoFinal As String,
      ByVal FlagLeitura As String) As Integer

  Declare Function Pririro_FI_CancelaAcrescimoDescontoItemMFD Lib "BEMAFI32.DLL" (
      ByVal cFlag As String,
      ByVal cItem As String) As Integer

  Declare Function Pririro_FI_SubTotalizaCupomMFD Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_TotalizaCupomMFD Lib "BEMAFI32.DLL" () As Integer

  Declare Function Pririro_FI_MarcaModeloTipoImpressoraMFD Lib "BEMAFI32.DLL" (
      ByVal Marca As String,
      ByVal Modelo As String,
      ByVal Tipo As String) As Integer

  ''' <summary>
  ''' Its Integer result is what Pririro_Verifica_iRetorno_Impressora stores in iRetorno. A result
  ''' of 1 from this call alone decides the whole check, with no status bytes examined.
  ''' </summary>
  Declare Function Pririro_FI_VerificaEstadoImpressoraMFD Lib "BEMAFI32.dll" (
      ByRef ACK As Integer,
      ByRef ST1 As Integer,
      ByRef ST2 As Integer,
      ByRef ST3 As Integer) As Integer

  Declare Function Pririro_FI_VerificaEstadoImpressora Lib "BEMAFI32.dll" (
      ByRef ACK As Integer,
      ByRef ST1 As Integer,
      ByRef ST2 As Integer) As Integer


#End Region

  ''' <summary>
  ''' Returns True when the printer may take the next step and False after a message explains why
  ''' not. naoVerificarCupomAberto is passed to the ST1 and ST3 analysers so that the "fiscal
  ''' receipt open" state can be tolerated instead of reported.
  ''' </summary>
  Public Function Pririro_Verifica_iRetorno_Impressora(Ds_Funcao As String, Optional naoVerificarCupomAberto As Boolean = False) As Boolean
    Dim sACK As Integer
    Dim sST1 As Integer
    Dim sST2 As Integer
    Dim sST3 As Integer
    ' Overwrites the shared iRetorno with this status query's result. The code the caller's
    ' previous command left there is not examined by this method.
    iRetorno = Pririro_FI_VerificaEstadoImpressoraMFD(sACK, sST1, sST2, sST3)

    ' A result of 1 returns True at once, without reading ACK or any ST byte.
    If iRetorno = 1 Then Return True

    ' AnalisarIRetorno rejects only the codes it lists. Any other non-1 value, such as -27 or a
    ' positive number, falls through to the status-byte checks below.
    If AnalisarIRetorno(iRetorno) = False Then Return False

    ' Re-reads ACK and ST1 to ST3 into the local variables. This call's own return value is
    ' discarded, so only the four ByRef bytes drive the checks that follow.
    Pririro_FI_RetornoImpressoraMFD(sACK, sST1, sST2, sST3)

    'ACK
    If sACK = 21 Then
      ' ACK 21 is reported as a NAK and ends the check before any ST byte is decoded.
      MsgBox("A Impressora retornou NAK !" & vbCr &
              "Erro de Protocolo de Comunicação !", vbInformation, "Atenção")
      Return False
    End If
    ' The bytes are checked in the order ST1, ST2, ST3, and only nonzero bytes are analysed. The
    ' first analyser that returns False stops the chain, so a problem in a later byte is not
    ' reported in the same call.
    If sST1 <> 0 Then
      If AnalisariST1(sST1, naoVerificarCupomAberto) = False Then Return False
    End If
    If sST2 <> 0 Then
      If AnalisariST12(sST2) = False Then Return False
    End If
    If sST3 <> 0 Then
      ' ST3 is passed whole, because AnalisariST3 treats it as one numeric code rather than as
      ' bits.
      If AnalisariST3(sST3, naoVerificarCupomAberto) = False Then Return False
    End If
    Return True
  End Function
  ''' <summary>
  ''' Maps a library return code to a message. It shows a box and returns False for 0, -1 to -8 and
  ''' -30. Every other value, including 1, -27 and positive numbers, matches no Case and returns
  ''' True without a box.
  ''' </summary>
  Public Function AnalisarIRetorno(ByVal iRetorno As Integer) As Boolean
    Dim strRetorno As String = ""
    Select Case iRetorno
      Case 0
        strRetorno = "Erro de Comunicação !"
      Case -1
        strRetorno = "Erro de execução na Função !"
      Case -2
        strRetorno = "Parâmetro inválido na Função !"
      Case -3
        strRetorno = "Alíquota não Programada !"
      Case -4
        strRetorno = "Arquivo BEMAFI32.INI não Encontrado !"
      Case -5
        strRetorno = "Erro ao abrir a Porta de Comunicação !"
      Case -6
        strRetorno = "Impressora Desligada ou Cabo de Comunicação Desconectado !"
      Case -7
        strRetorno = "Código do Banco não encontrado no arquivo BEMAFI32.INI !"
      Case -8
        strRetorno = "Erro ao criar ou gravar arquivo STATUS.TXT ou RETORNO.TXT !"
      Case -30
        strRetorno = "Função incompatível com a impressora fiscal YANCO !"
    End Select
    ' The two tests on strRetorno agree, so a box is shown exactly when False is returned.
    If strRetorno <> "" Then
      MsgBox(strRetorno, vbInformation, "Atenção")
    End If
    If String.IsNullOrEmpty(strRetorno) Then
      Return True
    Else
      Return False
    End If

  End Function
  ''' <summary>
  ''' Reads ST3 as a single error number looked up in the table below, not as a bit field. Codes 1
  ''' to 208 show their text and return False, except 7 when naoVerificarCupomAberto is set. Values
  ''' outside the table leave sMsg empty and return True.
  ''' </summary>
  Private Function AnalisariST3(ByVal iST3 As Integer, naoVerificarCupomAberto As Boolean) As Boolean
    Dim sMsg As String = ""
    Select Case iST3
      ' The caller passes only nonzero values, so this branch is not reached from
      ' Pririro_Verifica_iRetorno_Impressora. Called with 0, it would show "COMANDO OK" and still
      ' return False.
      Case 0
        sMsg = "COMANDO OK"
      Case 1
        sMsg = "COMANDO INVÁLIDO"
      Case 2
        sMsg = "ERRO DESCONHECIDO"
      Case 3
        sMsg = "NÚMERO DE PARÂMETRO INVÁLIDO"
      Case 4
        sMsg = "TIPO DE PARÂMETRO INVÁLIDO"
      Case 5
        sMsg = "TODAS ALÍQUOTAS JÁ PROGRAMADAS"
      Case 6
        sMsg = "TOTALIZADOR NÃO FISCAL JÁ PROGRAMADO"
      Case 7
        ' With the flag set, code 7 gets an empty message, which the tail of the function turns
        ' into True with no box.
        If naoVerificarCupomAberto Then
          sMsg = ""
        Else
          sMsg = "CUPOM FISCAL ABERTO"
        End If
      Case 8
        sMsg = "CUPOM FISCAL FECHADO"
      Case 9
        sMsg = "ECF OCUPADO"
      Case 10
        sMsg = "IMPRESSORA EM ERRO"
      Case 11
        sMsg = "IMPRESSORA SEM PAPEL"
      Case 12
        sMsg = "IMPRESSORA COM CABEÇA LEVANTADA"
      Case 13
        sMsg = "IMPRESSORA OFF LINE"
      Case 14
        sMsg = "ALÍQUOTA NÃO PROGRAMADA"
      Case 15
        sMsg = "TERMINADOR DE STRING FALTANDO"
      Case 16
        sMsg = "ACRÉSCIMO OU DESCONTO MAIOR QUE O TOTAL DO CUPOM FISCAL"
      Case 17
        sMsg = "CUPOM FISCAL SEM ITEM VENDIDO"
      Case 18
        sMsg = "COMANDO NÃO EFETIVADO"
      Case 19
        sMsg = "SEM ESPAÇO PARA NOVAS FORMAS DE PAGAMENTO"
      Case 20
        sMsg = "FORMA DE PAGAMENTO NÃO PROGRAMADA"
      Case 21
        sMsg = "ÍNDICE MAIOR QUE NÚMERO DE FORMA DE PAGAMENTO"
      Case 22
        sMsg = "FORMAS DE PAGAMENTO ENCERRADAS"
      Case 23
        sMsg = "CUPOM NÃO TOTALIZADO"
      Case 24
        sMsg = "COMANDO MAIOR QUE 7Fh (127d)"
      Case 25
        sMsg = "CUPOM FISCAL ABERTO E SEM ÍTEM"
      Case 26
        sMsg = "CANCELAMENTO NÃO IMEDIATAMENTE APÓS"
      Case 27
        sMsg = "CANCELAMENTO JÁ EFETUADO"
      Case 28
        sMsg = "COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO OU JÁ EMITIDO"
      Case 29
        sMsg = "MEIO DE PAGAMENTO NÃO PERMITE TEF"
      Case 30
        sMsg = "SEM COMPROVANTE NÃO FISCAL ABERTO"
      Case 31
        sMsg = "COMPROVANTE DE CRÉDITO OU DÉBITO JÁ ABERTO"
      Case 32
        sMsg = "REIMPRESSÃO NÃO PERMITIDA"
      Case 33
        sMsg = "COMPROVANTE NÃO FISCAL JÁ ABERTO"
      Case 34
        sMsg = "TOTALIZADOR NÃO FISCAL NÃO PROGRAMADO"
      Case 35
        sMsg = "CUPOM NÃO FISCAL SEM ÍTEM VENDIDO"
      Case 36
        sMsg = "ACRÉSCIMO E DESCONTO MAIOR QUE TOTAL CNF"
      Case 37
        sMsg = "MEIO DE PAGAMENTO NÃO INDICADO"
      Case 38
        sMsg = "MEIO DE PAGAMENTO DIFERENTE DO TOTAL DO RECEBIMENTO"
      Case 39
        sMsg = "NÃO PERMITIDO MAIS DE UMA SANGRIA OU SUPRIMENTO"
      Case 40
        sMsg = "RELATÓRIO GERENCIAL JÁ PROGRAMADO"
      Case 41
        sMsg = "RELATÓRIO GERENCIAL NÃO PROGRAMADO"
      Case 42
        sMsg = "RELATÓRIO GERENCIAL NÃO PERMITIDO"
      Case 43
        sMsg = "MFD NÃO INICIALIZADA"
      Case 44
        sMsg = "MFD AUSENTE"
      Case 45
        sMsg = "MFD SEM NÚMERO DE SÉRIE"
      Case 46
        sMsg = "MFD JÁ INICIALIZADA"
      Case 47
        sMsg = "MFD LOTADA"
      Case 48
        sMsg = "CUPOM NÃO FISCAL ABERTO"
      Case 49
        sMsg = "MEMÓRIA FISCAL DESCONECTADA"
      Case 50
        sMsg = "MEMÓRIA FISCAL SEM NÚMERO DE SÉRIE DA MFD"
      Case 51
        sMsg = "MEMÓRIA FISCAL LOTADA"
      Case 52
        sMsg = "DATA INICIAL INVÁLIDA"
      Case 53
        sMsg = "DATA FINAL INVÁLIDA"
      Case 54
        sMsg = "CONTADOR DE REDUÇÃO Z INICIAL INVÁLIDO"
      Case 55
        sMsg = "CONTADOR DE REDUÇÃO Z FINAL INVÁLIDO"
      Case 56
        sMsg = "ERRO DE ALOCAÇÃO"
      Case 57
        sMsg = "DADOS DO RTC INCORRETOS"
      Case 58
        sMsg = "DATA ANTERIOR AO ÚLTIMO DOCUMENTO EMITIDO"
      Case 59
        sMsg = "FORA DE INTERVENÇÃO TÉCNICA"
      Case 60
        sMsg = "EM INTERVENÇÃO TÉCNICA"
      Case 61
        sMsg = "ERRO NA MEMÓRIA DE TRABALHO"
      Case 62
        sMsg = " JÁ HOUVE MOVIMENTO NO DIA"
      Case 63
        sMsg = "BLOQUEIO POR RZ"
      Case 64
        sMsg = "FORMA DE PAGAMENTO ABERTA"
      Case 65
        sMsg = "AGUARDANDO PRIMEIRO PROPRIETÁRIO"
      Case 66
        sMsg = "AGUARDANDO RZ"
      Case 67
        sMsg = "ECF OU LOJA IGUAL A ZERO"
      Case 68
        sMsg = "CUPOM ADICIONAL NÃO PERMITIDO"
      Case 69
        sMsg = "DESCONTO MAIOR QUE TOTAL VENDIDO EM ICMS"
      Case 70
        sMsg = "RECEBIMENTO NÃO FISCAL NULO NÃO PERMITIDO"
      Case 71
        sMsg = "ACRÉSCIMO OU DESCONTO MAIOR QUE TOTAL NÃO FISCAL"
      Case 72
        sMsg = "MEMÓRIA FISCAL LOTADA PARA NOVO CARTUCHO"
      Case 73
        sMsg = "ERRO DE GRAVAÇÃO NA MF"
      Case 74
        sMsg = "ERRO DE GRAVAÇÃO NA MFD"
      Case 75
        sMsg = "DADOS DO RTC ANTERIORES AO ÚLTIMO DOC ARMAZENADO"
      Case 76
        sMsg = "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR LEITURAS DA MFD"
      Case 77
        sMsg = "MEMÓRIA FISCAL SEM ESPAÇO PARA GRAVAR VERSAO DO SB"
      Case 78
        sMsg = "DESCRIÇÃO IGUAL A DEFAULT NÃO PERMITIDO"
      Case 79
        sMsg = "EXTRAPOLADO NÚMERO DE REPETIÇÕES PERMITIDAS"
      Case 80
        sMsg = "SEGUNDA VIA DO COMPROVANTE DE CRÉDITO OU DÉBITO NÃO PERMITIDO"
      Case 81
        sMsg = "PARCELAMENTO FORA DA SEQUÊNCIA"
      Case 82
        sMsg = "COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
      Case 83
        sMsg = "TEXTO COM SEQUÊNCIA DE ESC INVÁLIDA"
      Case 84
        sMsg = "TEXTO COM SEQUÊNCIA DE ESC INCOMPLETA"
      Case 85
        sMsg = "VENDA COM VALOR NULO"
      Case 86
        sMsg = "ESTORNO DE VALOR NULO"
      Case 87
        sMsg = "FORMA DE PAGAMENTO DIFERENTE DO TOTAL DA SANGRIA"
      Case 88
        sMsg = "REDUÇÃO NÃO PERMITIDA EM INTERVENÇÃO TÉCNICA"
      Case 89
        sMsg = "AGUARDANDO RZ PARA ENTRADA EM INTERVENÇÃO TÉCNICA"
      Case 90
        sMsg = "FORMA DE PAGAMENTO COM VALOR NULO NÃO PERMITIDO"
      Case 91
        sMsg = "ACRÉSCIMO E DESCONTO MAIOR QUE VALOR DO ÍTEM"
      Case 92
        sMsg = "AUTENTICAÇÃO NÃO PERMITIDA"
      Case 93
        sMsg = "TIMEOUT NA VALIDAÇÃO"
      Case 94
        sMsg = "COMANDO NÃO EXECUTADO EM IMPRESSORA BILHETE DE PASSAGEM"
      Case 95
        sMsg = "COMANDO NÃO EXECUTADO EM IMPRESSORA DE CUPOM FISCAL"
      Case 96
        sMsg = "CUPOM NÃO FISCAL FECHADO"
      Case 97
        sMsg = "PARÂMETRO NÃO ASCII EM CAMPO ASCII"
      Case 98
        sMsg = "PARÂMETRO NÃO ASCII NUMÉRICO EM CAMPO ASCII NUMÉRICO"
      Case 99
        sMsg = "TIPO DE TRANSPORTE INVÁLIDO"
      Case 100
        sMsg = "DATA E HORA INVÁLIDA"
      Case 101
        sMsg = "SEM RELATÓRIO GERENCIAL OU COMPROVANTE DE CRÉDITO OU DÉBITO ABERTO"
      Case 102
        sMsg = "NÚMERO DO TOTALIZADOR NÃO FISCAL INVÁLIDO"
      Case 103
        sMsg = "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO"
      Case 104
        sMsg = "ACRÉSCIMO OU DESCONTO EM SANGRIA OU SUPRIMENTO NÃO PERMITIDO"
      Case 105
        sMsg = "NÚMERO DO RELATÓRIO GERENCIAL INVÁLIDO"
      Case 106
        sMsg = "FORMA DE PAGAMENTO ORIGEM NÃO PROGRAMADA"
      Case 107
        sMsg = "FORMA DE PAGAMENTO DESTINO NÃO PROGRAMADA"
      Case 108
        sMsg = "ESTORNO MAIOR QUE FORMA PAGAMENTO"
      Case 109
        sMsg = "CARACTER NUMÉRICO NA CODIFICAÇÃO GT NÃO PERMITIDO"
      Case 110
        sMsg = "ERRO NA INICIALIZAÇÃO DA MF"
      Case 111
        sMsg = "NOME DO TOTALIZADOR EM BRANCO NÃO PERMITIDO"
      Case 112
        sMsg = "DATA E HORA ANTERIORES AO ÚLTIMO DOC ARMAZENADO"
      Case 113
        sMsg = "PARÂMETRO DE ACRÉSCIMO OU DESCONTO INVÁLIDO"
      Case 114
        sMsg = "ÍTEM ANTERIOR AOS TREZENTOS ÚLTIMOS"
      Case 115
        sMsg = "ÍTEM NÃO EXISTE OU JÁ CANCELADO"
      Case 116
        sMsg = "CÓDIGO COM ESPAÇOS NÃO PERMITIDO"
      Case 117
        sMsg = "DESCRICAO SEM CARACTER ALFABÉTICO NÃO PERMITIDO"
      Case 118
        sMsg = "ACRÉSCIMO MAIOR QUE VALOR DO ÍTEM"
      Case 119
        sMsg = "DESCONTO MAIOR QUE VALOR DO ÍTEM"
      Case 120
        sMsg = "DESCONTO EM ISS NÃO PERMITIDO"
      Case 121
        sMsg = "ACRÉSCIMO EM ÍTEM JÁ EFETUADO"
      Case 122
        sMsg = "DESCONTO EM ÍTEM JÁ EFETUADO"
      Case 123
        sMsg = "ERRO NA MEMÓRIA FISCAL CHAMAR CREDENCIADO"
      Case 124
        sMsg = "AGUARDANDO GRAVAÇÃO NA MEMÓRIA FISCAL"
      Case 125
        sMsg = "CARACTER REPETIDO NA CODIFICAÇÃO DO GT"
      Case 126
        sMsg = "VERSÃO JÁ GRAVADA NA MEMÓRIA FISCAL"
      Case 127
        sMsg = "ESTOURO DE CAPACIDADE NO CHEQUE"
      Case 128
        sMsg = "TIMEOUT NA LEITURA DO CHEQUE"
      Case 129
        sMsg = "MÊS INVÁLIDO"
      Case 130
        sMsg = "COORDENADA INVÁLIDA"
      Case 131
        sMsg = "SOBREPOSIÇÃO DE TEXTO"
      Case 132
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO VALOR"
      Case 133
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO EXTENSO"
      Case 134
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO FAVORECIDO"
      Case 135
        sMsg = "SOBREPOSIÇÃO DE TEXTO NA LOCALIDADE"
      Case 136
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO OPCIONAL"
      Case 137
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO DIA"
      Case 138
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO MÊS"
      Case 139
        sMsg = "SOBREPOSIÇÃO DE TEXTO NO ANO"
      Case 140
        sMsg = "USANDO MFD DE OUTRO ECF"
      Case 141
        sMsg = "PRIMEIRO DADO DIFERENTE DE ESC OU 1C"
      Case 142
        sMsg = "NÃO PERMITIDO ALTERAR SEM INTERVENÇÃO TÉCNICA"
      Case 143
        sMsg = "DADOS DA ÚLTIMA RZ CORROMPIDOS"
      Case 144
        sMsg = "COMANDO NÃO PERMITIDO NO MODO INICIALIZAÇÃO"
      Case 145
        sMsg = "AGUARDANDO ACERTO DE RELÓGIO"
      Case 146
        sMsg = "MFD JÁ INICIALIZADA PARA OUTRA MF"
      Case 147
        sMsg = "AGUARDANDO ACERTO DO RELÓGIO OU DESBLOQUEIO PELO TECLADO"
      Case 148
        sMsg = "VALOR FORMA DE PAGAMENTO MAIOR QUE MÁXIMO PERMITIDO"
      Case 149
        sMsg = "RAZÃO SOCIAL EM BRANCO"
      Case 150
        sMsg = "NOME DE FANTASIA EM BRANCO"
      Case 151
        sMsg = "ENDEREÇO EM BRANCO"
      Case 152
        sMsg = "ESTORNO DE CDC NÃO PERMITIDO"
      Case 153
        sMsg = "DADOS DO PROPRIETÁRIO IGUAIS AO ATUAL"
      Case 154
        sMsg = "ESTORNO DE FORMA DE PAGAMENTO NÃO PERMITIDO"
      Case 155
        sMsg = "DESCRIÇÃO FORMA DE PAGAMENTO IGUAL JÁ PROGRAMADA"
      Case 156
        sMsg = "ACERTO DE HORÁRIO DE VERÃO SÓ IMEDIATAMENTE APÓS RZ"
      Case 157
        sMsg = "IT NÃO PERMITIDA MF RESERVADA PARA RZ"
      Case 158
        sMsg = "SENHA CNPJ INVÁLIDA"
      Case 159
        sMsg = "TIMEOUT NA INICIALIZAÇÃO DA NOVA MF"
      Case 160
        sMsg = "NÃO ENCONTRADO DADOS NA MFD"
      Case 161
        sMsg = "SANGRIA OU SUPRIMENTO DEVEM SER ÚNICOS NO CNF"
      Case 162
        sMsg = "ÍNDICE DA FORMA DE PAGAMENTO NULO NÃO PERMITIDO"
      Case 163
        sMsg = "UF DESTINO INVÁLIDA"
      Case 164
        sMsg = "TIPO DE TRANSPORTE INCOMPATÍVEL COM UF DESTINO"
      Case 165
        sMsg = "DESCRIÇÃO DO PRIMEIRO ÍTEM DO BILHETE DE PASSAGEM DIFERENTE DE TARIFA"
      Case 166
        sMsg = "AGUARDANDO IMPRESSÃO DE CHEQUE OU AUTENTICAÇÃO"
      Case 167
        sMsg = "NÃO PERMITIDO PROGRAMAÇAO CNPJ IE COM ESPAÇOS EM BRANCO"
      Case 168
        sMsg = "NÃO PERMITIDO PROGRAMAÇÃO UF COM ESPAÇOS EM BRANCO"
      Case 169
        sMsg = "NÚMERO DE IMPRESSÕES DA FITA DETALHE NESTA INTERVENÇÃO TÉCNICA ESGOTADO"
      Case 170
        sMsg = "CF JÁ SUBTOTALIZADO"
      Case 171
        sMsg = "CUPOM NÃO SUBTOTALIZADO"
      Case 172
        sMsg = "ACRÉSCIMO EM SUBTOTAL JÁ EFETUADO"
      Case 173
        sMsg = "DESCONTO EM SUBTOTAL JÁ EFETUADO"
      Case 174
        sMsg = "ACRÉSCIMO NULO NÃO PERMITIDO"
      Case 175
        sMsg = "DESCONTO NULO NÃO PERMITIDO"
      Case 176
        sMsg = "CANCELAMENTO DE ACRÉSCIMO OU DESCONTO EM SUBTOTAL NÃO PERMITIDO"
      Case 177
        sMsg = "DATA INVÁLIDA"
      Case 178
        sMsg = "VALOR DO CHEQUE NULO NÃO PERMITIDO"
      Case 179
        sMsg = "VALOR DO CHEQUE INVÁLIDO"
      Case 180
        sMsg = "CHEQUE SEM LOCALIDADE NÃO PERMITIDO"
      Case 181
        sMsg = "CANCELAMENTO ACRÉSCIMO EM ÍTEM NÃO PERMITIDO"
      Case 182
        sMsg = "CANCELAMENTO DESCONTO EM ÍTEM NÃO PERMITIDO"
      Case 183
        sMsg = "NÚMERO MÁXIMO DE ÍTENS ATINGIDO"
      Case 184
        sMsg = "NÚMERO DE ÍTEM NULO NÃO PERMITIDO"
      Case 185
        sMsg = "MAIS QUE DUAS ALÍQUOTAS DIFERENTES NO BILHETE DE PASSAGEM NÃO PERMITIDO"
      Case 186
        sMsg = "ACRÉSCIMO OU DESCONTO EM ITEM NÃO PERMITIDO"
      Case 187
        sMsg = "CANCELAMENTO DE ACRÉSCIMO OU DESCONTO EM ITEM NÃO PERMITIDO"
      Case 188
        sMsg = "CLICHE JÁ IMPRESSO"
      Case 189
        sMsg = "TEXTO OPCIONAL DO CHEQUE EXCEDEU O MÁXIMO PERMITIDO"
      Case 190
        sMsg = "IMPRESSÃO AUTOMÁTICA NO VERSO NÃO PERMITIDO NESTE EQUIPAMENTO"
      Case 191
        sMsg = "TIMEOUT NA INSERÇÃO DO CHEQUE"
      Case 192
        sMsg = "OVERFLOW NA CAPACIDADE DE TEXTO DO COMPROVANTE DE CRÉDITO OU DÉBITO"
      Case 193
        sMsg = "PROGRAMAÇÃO DE ESPAÇOS ENTRE CUPONS MENOR QUE O MÍNIMO PERMITIDO"
      Case 194
        sMsg = "EQUIPAMENTO NÃO POSSUI LEITOR DE CHEQUE"
      Case 195
        sMsg = "PROGRAMAÇÃO DE ALÍQUOTA COM VALOR NULO NÃO PERMITIDO"
      Case 196
        sMsg = "PARÂMETRO BAUD RATE INVÁLIDO"
      Case 197
        sMsg = "CONFIGURAÇÃO PERMITIDA SOMENTE PELA PORTA DOS FISCO"
      Case 198
        sMsg = "VALOR TOTAL DO ITEM EXCEDE 11 DÍGITOS"
      Case 199
        sMsg = "PROGRAMAÇÃO DA MOEDA COM ESPAÇOS EM BRACO NÃO PERMITIDO"
      Case 200
        sMsg = "CASAS DECIMAIS DEVEM SER PROGRAMADAS COM 2 OU 3"
      Case 201
        sMsg = "NÃO PERMITE CADASTRAR USUÁRIOS DIFERENTES NA MESMA MFD"
      Case 202
        sMsg = "IDENTIFICAÇÃO DO CONSUMIDOR NÃO PERMITIDA PARA SANGRIA OU SUPRIMENTO"
      Case 203
        sMsg = "CASAS DECIMAIS EM QUANTIDADE MAIOR DO QUE A PERMITIDA"
      Case 204
        sMsg = "CASAS DECIMAIS DO UNITÁRIO MAIOR DO QUE O PERMITIDA"
      Case 205
        sMsg = "POSIÇÃO RESERVADA PARA ICMS"
      Case 206
        sMsg = "POSIÇÃO RESERVADA PARA ISS"
      Case 207
        sMsg = "TODAS AS ALÍQUOTAS COM A MESMA VINCULAÇÃO NÃO PERMITIDO"
      Case 208
        sMsg = "DATA DE EMBARQUE ANTERIOR A DATA DE EMISSÃO"
    End Select
    ' An empty sMsg is the only way to reach True. Code 62's text begins with a space but is still
    ' non-empty, so it is reported.
    If sMsg <> "" Then MsgBox(sMsg, vbInformation, "Atenção")
    If String.IsNullOrEmpty(sMsg) Then
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Reports every set bit of ST2 in one box. For example, ST2 = 5 (4 + 1) reports "Cancelamento
  ''' não permitido" and "Comando não executado". Any value from 1 to 255 yields a message and False.
  ''' </summary>
  Private Function AnalisariST12(ByVal iST2 As Integer) As Boolean

    ' Builds the text by testing bits from high to low and subtracting each one found, so every
    ' set bit below 256 is listed once. For example, ST2 = 200 becomes 72 ("Tipo de Parâmetro"),
    ' then 8 ("Memória Fiscal Lotada"), then 0 ("Capacidade de Alíquota").
    Dim sMsg As String = ""
    If iST2 >= 128 Then
      iST2 -= 128
      sMsg &= "Tipo de Parâmetro de Comando Inválido" & vbCr
    End If
    If iST2 >= 64 Then
      iST2 -= 64
      sMsg &= "Memória Fiscal Lotada" & vbCr
    End If
    If iST2 >= 32 Then
      iST2 -= 32
      sMsg &= "Erro na CMOS" & vbCr
    End If
    If iST2 >= 16 Then
      iST2 -= 16
      sMsg &= "Alíquota não Programada" & vbCr
    End If
    If iST2 >= 8 Then
      iST2 -= 8
      sMsg &= "Capacidade de Alíquota Programáveis Lotada" & vbCr
    End If
    If iST2 >= 4 Then
      iST2 -= 4
      sMsg &= "Cancelamento não permitido" & vbCr
    End If
    If iST2 >= 2 Then
      iST2 -= 2
      sMsg &= "CGC/IE do Proprietário não Programados" & vbCr
    End If
    If iST2 >= 1 Then
      iST2 -= 1
      sMsg &= "Comando não executado" & vbCr
    End If

    ' Every entry ends with vbCr, so the box shows one condition per line in descending bit order.
    If sMsg <> "" Then MsgBox(sMsg, vbInformation, "Atenção")
    ' Zero or negative input passes no test, leaves sMsg empty and returns True. The caller only
    ' sends nonzero values.
    If String.IsNullOrEmpty(sMsg) Then
      Return True
    Else
      Return False
    End If

  End Function
  ''' <summary>
  ''' Unlike AnalisariST12, this reports only the highest set bit, because the tests form an ElseIf
  ''' chain. ST1 = 130 (128 + 2) shows only "Sem Papel" and returns False, and the open-receipt bit
  ''' is never reached.
  ''' </summary>
  Private Function AnalisariST1(ByVal iST1 As Integer, naoVerificarCupomAberto As Boolean) As Boolean

    Dim sMsg As String = ""
    ' The ranges run from the top down, so each branch covers one power of two up to the next. For
    ' example, 64 to 127 always lands on "Pouco Papel" whatever the lower bits are.
    If iST1 >= 128 Then
      sMsg = "Sem Papel"
    ElseIf iST1 >= 64 Then
      sMsg = "Pouco Papel"
    ElseIf iST1 >= 32 Then
      sMsg = "Erro no Relógio"
    ElseIf iST1 >= 16 Then
      sMsg = "Impressora em Erro"
    ElseIf iST1 >= 8 Then
      sMsg = "Primeiro Dado do Comando não foi ESC"
    ElseIf iST1 >= 4 Then
      sMsg = "Comando Inexistente"
    ElseIf iST1 >= 2 Then
      ' Reached when ST1 is 2 or 3. With naoVerificarCupomAberto set, the method returns True
      ' before any box, so ST1 = 3 also passes and its low bit ("Número de Parâmetros Inválidos")
      ' goes unreported.
      sMsg = "Cupom Fiscal Aberto"
      If naoVerificarCupomAberto = True Then
        Return True
      End If
    ElseIf iST1 >= 1 Then
      ' Only ST1 = 1 reaches this branch. The trailing vbCr is part of the displayed text.
      sMsg = "Número de Parâmetros Inválidos" & vbCr
    End If

    ' Negative input matches no branch, leaves sMsg empty and returns True.
    If sMsg <> "" Then MsgBox(sMsg, vbInformation, "Atenção")
    If String.IsNullOrEmpty(sMsg) Then
      Return True
    Else
      Return False
    End If

  End Function

  ''' <summary>
  ''' Decodes every set bit of ST1 and ST2 into one combined message, unlike AnalisariST1, which
  ''' reports only the highest bit. Reads the shared iRetorno left by the
  ''' caller's last command and returns True only when it is 1.
  ''' </summary>
  Public Function Pririro_VerificaRetornoImpressora_OLD2(Ds_Funcao As String) As Boolean

    Try

      Dim sMsg As String = ""
      Dim sMsgRetorno As String = ""
      ' Picks the headline text from the code. Unknown codes get a generic text with the number
      ' appended, so -9 gives "Ocorreu um erro desconhecido. Erro nº -9".
      Select Case iRetorno
        Case 1
        ' Case 1 has no body, so sMsg stays empty and the If below skips all decoding.
        Case 0
          sMsg = "Erro de comunicação."
        Case -2
          sMsg = "Parâmetro inválido na função."
        Case -4
          sMsg = "O arquivo de inicialização Elgin.ini não foi encontrado no diretório de sistema do Windows."
        Case -5
          sMsg = "Erro ao abrir a porta de comunicação."
        Case -27
          sMsg = "Status da impressora diferente de 6,0,0 (ACK, ByVal ST1 e ST2)."
        Case Else
          sMsg = "Ocorreu um erro desconhecido. Erro nº " & iRetorno
      End Select

      ' For any code other than 1, the headline is never shown alone: the status bytes are always
      ' read and appended first.
      If iRetorno <> 1 Then
        'Verifica o status de Erro da Impressora 
        Dim A As Integer = 0
        Dim B As Integer = 0
        Dim C As Integer = 0
        ' The status query's own result replaces the shared iRetorno. After this method, the
        ' caller sees that value rather than the original failure code.
        iRetorno = Pririro_FI_RetornoImpressora(A, B, C)

        ' B holds ST1 and C holds ST2, while A (ACK) is not examined. Each byte is decoded from
        ' 128 down, subtracting as it goes, so every set bit is listed. For example, B = 66 gives
        ' "O papel esta acabando" and then "Cupom fiscal aberto".
        If B >= 128 Then
          B = B - 128
          sMsgRetorno += vbCrLf & "O papel acabou"
        End If

        If B >= 64 Then
          B = B - 64
          sMsgRetorno += vbCrLf & "O papel esta acabando"
        End If

        If B >= 32 Then
          B = B - 32
          sMsgRetorno += vbCrLf & "Erro no relógio da impressora"
        End If

        If B >= 16 Then
          B = B - 16
          sMsgRetorno += vbCrLf & "Impressora em erro"
        End If

        If B >= 8 Then
          B = B - 8
          sMsgRetorno += vbCrLf & "Primeiro dado do método não foi ESC"
        End If

        If B >= 4 Then
          B = B - 4
          sMsgRetorno += vbCrLf & "Método inexistente"
        End If

        If B >= 2 Then
          B = B - 2
          sMsgRetorno += vbCrLf & "Cupom fiscal aberto"
        End If

        If B >= 1 Then
          B = B - 1
          sMsgRetorno += vbCrLf & "Número de parâmetro(s) inválido(s)"
        End If

        ' ST2 lines are appended after all ST1 lines, in the same descending order, each prefixed
        ' with vbCrLf.
        If C >= 128 Then
          C = C - 128
          sMsgRetorno += vbCrLf & "Tipo de parâmetro do método inválido"
        End If

        If C >= 64 Then
          C = C - 64
          sMsgRetorno += vbCrLf & "Memória fiscal cheia"
        End If

        If C >= 32 Then
          C = C - 32
          sMsgRetorno += vbCrLf & "Erro na memória RAM"
        End If

        If C >= 16 Then
          C = C - 16
          sMsgRetorno += vbCrLf & "Alíquota não definida"
        End If

        If C >= 8 Then
          C = C - 8
          sMsgRetorno += vbCrLf & "Capacidade de alíquotas esgotada"
        End If

        If C >= 4 Then
          C = C - 4
          sMsgRetorno += vbCrLf & "Este cancelamento não é permitido"
        End If

        If C >= 2 Then
          C = C - 2
          sMsgRetorno += vbCrLf & "CNPJ/IE do Proprietário não definidos"
        End If

        If C >= 1 Then
          C = C - 1
          sMsgRetorno += vbCrLf & "Método não executado"
        End If

        ' Combines the headline, the decoded status lines and Ds_Funcao, so the box names the
        ' operation that failed. The title comes from the application's assembly information.
        MsgBox(sMsg & vbCrLf & sMsgRetorno & vbCrLf & "Função: " & Ds_Funcao, vbCritical, My.Application.Info.Title)
        ' Also writes the decoded status text to lbl_Produto on frm_Principal. That text begins
        ' with a line break because each entry is prefixed with vbCrLf, and it is empty when
        ' neither byte has a bit set.
        frm_Principal.lbl_Produto.Text = sMsgRetorno
        ' Every non-1 code ends here with False, whatever the status bytes contained.
        Return False
      End If

      Return True

    Catch ex As Exception
      ' Exceptions from the library calls, the message box or the form access go to Trata_Erros
      ' with the method name attached. The function then ends without a Return, so it yields
      ' False, the Boolean default.
      Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
    End Try

  End Function
  ''' <summary>
  ''' Checks the shared iRetorno and can add a caller-supplied line built from Label followed by
  ''' iRetornoFuncao. It returns True for 1 or -27 when ACK is not 21 and both ST1 and ST2 are zero,
  ''' and for any code the chain does not name. Every branch that shows an error falls to End
  ''' Function and so returns False.
  ''' </summary>
  Public Function Pririro_VerificaRetornoImpressora_OLD(ByVal Label As String, ByVal iRetornoFuncao As String, ByVal TituloJanela As String) As Boolean

    Dim ACK As Integer = 0
    Dim ST1 As Integer = 0
    Dim ST2 As Integer = 0
    Dim ST3 As Integer = 0
    Dim RetornoStr As String = ""
    Dim StatusStr As String = ""
    Dim RetornoText As String = ""
    Dim BlocoRetorno As Integer = 0

    ' A code of 0 shows its box and, having no Return, yields False.
    If iRetorno = 0 Then
      MsgBox("Erro de comunicação com a impressora.", MsgBoxStyle.Critical, TituloJanela)
    ElseIf (iRetorno = 1 Or iRetorno = -27) Then
      ' Only the three ByRef bytes are used; the call's return value is ignored.
      Pririro_FI_RetornoImpressora(ACK, ST1, ST2)
      ' Str reserves a leading sign position for non-negative numbers, so ACK 6, ST1 0 and ST2 0
      ' produce " 6, 0, 0" in the box.
      StatusStr = Str(ACK) & "," & Str(ST1) & "," & Str(ST2)
      ' BlocoRetorno is set only when both Label and iRetornoFuncao are non-empty. Only then is
      ' their concatenation added to a message.
      If Label <> "" And iRetornoFuncao <> "" Then BlocoRetorno = 1
      ' ACK 21 shows its own box and skips decoding. The branch has no Return, so the function
      ' yields False.
      If ACK = 21 Then
        MsgBox("Status da Impressora: 21" & vbCrLf & "Comando não executado", MsgBoxStyle.Information, TituloJanela)
      ElseIf (ST1 <> 0 Or ST2 <> 0) Then
        ' The same descending-bit decoding, collecting every set bit of ST1 and then ST2 into
        ' RetornoStr, one per line. For example, ST1 = 192 yields "Fim de Papel" and "Pouco
        ' Papel".
        If ST1 >= 128 Then
          RetornoStr = "Fim de Papel" & vbCr
          ST1 -= 128
        End If
        If ST1 >= 64 Then
          RetornoStr += "Pouco Papel" & vbCr
          ST1 -= 64
        End If

        If ST1 >= 32 Then
          RetornoStr += "Erro no relógio" & vbCr
          ST1 -= 32
        End If

        If ST1 >= 16 Then
          RetornoStr += "Impressora em erro" & vbCr
          ST1 -= 16
        End If
        If ST1 >= 8 Then
          RetornoStr += "Primeiro dado do comando não foi Esc" & vbCr
          ST1 -= 8
        End If
        If ST1 >= 4 Then
          RetornoStr += "Comando inexistente" & vbCr
          ST1 -= 4
        End If
        If ST1 >= 2 Then
          RetornoStr += "Cupom fiscal aberto" & vbCr
          ST1 -= 2
        End If
        If ST1 >= 1 Then
          RetornoStr += "Número de parâmetros inválido no comando" & vbCr
          ST1 -= 1
        End If
        ' ST2 is decoded only after ST1 has been reduced to zero. Its lines follow the ST1 lines
        ' in the same box.
        If ST2 >= 128 Then
          RetornoStr += "Tipo de Parâmetro de comando inválido" & vbCr
          ST2 -= 128
        End If

        If ST2 >= 64 Then
          RetornoStr += "Memória fiscal lotada" & vbCr
          ST2 -= 64
        End If

        If ST2 >= 32 Then
          RetornoStr += "Erro na CMOS" & vbCr
          ST2 -= 32
        End If
        If ST2 >= 16 Then
          RetornoStr += "Alíquota não programada" & vbCr
          ST2 -= 16
        End If
        If ST2 >= 8 Then
          RetornoStr += "Capacidade de alíquota programáveis lotada" & vbCr
          ST2 -= 8
        End If
        If ST2 >= 4 Then
          RetornoStr += "Cancelamento não permitido" & vbCr
          ST2 -= 4
        End If
        If ST2 >= 2 Then
          RetornoStr += "CGC/IE do proprietário não programados" & vbCr
          ST2 -= 2
        End If
        If ST2 >= 1 Then
          RetornoStr += "Comando não executado" & vbCr
          ST2 -= 1
        End If
        ' With the label block present, Label and iRetornoFuncao are appended after the decoded
        ' status. The box then shows both the printer condition and the caller's context.
        If BlocoRetorno <> 0 Then
          RetornoText = "Status da Impressora: " & StatusStr & vbCrLf & RetornoStr & vbCrLf & Label & iRetornoFuncao
        Else
          RetornoText = "Status da Impressora: " & StatusStr & vbCrLf & RetornoStr
        End If
        ' After the error box, control falls out of the If chain to End Function, so the result is
        ' False.
        MsgBox(RetornoText, MsgBoxStyle.Information, TituloJanela)
      Else
        ' On a clean status, a box appears only when the label block was supplied. Otherwise
        ' RetornoText stays empty and True is returned with no box.
        If BlocoRetorno <> 0 Then
          RetornoText = Label & iRetornoFuncao
        End If
        If RetornoText <> "" Then MsgBox(RetornoText, MsgBoxStyle.Information, TituloJanela)
        Return True
      End If
    ElseIf iRetorno = -1 Then
      ' From here down, each listed negative code shows its own text and then falls to End
      ' Function, returning False.
      MsgBox("Erro de execução da função.", MsgBoxStyle.Critical, TituloJanela)
    ElseIf iRetorno = -2 Then
      MsgBox("Parâmetro inválido na função.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -3 Then
      MsgBox("Alíquota não programada.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -4 Then
      MsgBox("O arquivo de inicialização BemaFI32.ini não foi encontrado no diretório default. " & vbCr & "Por favor, copie esse arquivo para o diretório de sistema do Windows." & vbCr & "Se for o Windows 95 ou 98 é o diretório 'System' se for o Windows NT é o diretório 'System32'.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -5 Then
      MsgBox("Erro ao abrir a porta de comunicação.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -6 Then
      MsgBox("Impressora desligada ou cabo de comunicação desconectado.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -7 Then
      MsgBox("Banco não encontrado no arquivo BemaFI32.ini.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -8 Then
      MsgBox("Erro ao criar ou gravar no arquivo status.txt ou iRetorno.txt.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -18 Then
      MsgBox("Não foi possível abrir arquivo INTPOS.001 !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -19 Then
      MsgBox("Parâmetro diferentes !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -20 Then
      MsgBox("Transação cancelada pelo Operador !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -21 Then
      MsgBox("A Transação não foi aprovada !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -22 Then
      MsgBox("Não foi possível terminal a Impressão !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -23 Then
      MsgBox("Não foi possível terminal a Operação !", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -24 Then
      MsgBox("Forma de pagamento não programada.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -25 Then
      MsgBox("Totalizador não fiscal não programado.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -26 Then
      MsgBox("Transação já realizada.", MsgBoxStyle.Exclamation, TituloJanela)
    ElseIf iRetorno = -28 Then
      MsgBox("Não há dados para serem impressos.", MsgBoxStyle.Exclamation, TituloJanela)
    Else

      ' Reached by every code the chain above does not name, such as 2 or -9, which are treated as
      ' success without any message.
      Return True
    End If
  End Function

End Module
