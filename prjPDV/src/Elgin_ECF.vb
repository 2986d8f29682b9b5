''' <summary>
''' Elgin.dll functions that this program calls (the Elgin fiscal printer driver). A return of 1
''' is success; Elgin_Verifica_iRetorno_Impressora reads the others.
''' </summary>
Module Elgin_ECF

    ''' <summary>
    ''' Each Declare binds a managed signature to the Elgin.dll export of the same name. Because no
    ''' Ansi, Unicode or Auto modifier is given, every String argument is marshaled as an ANSI
    ''' string. Per the module summary, the Integer result is a status code that the caller stores
    ''' in iRetorno and then checks with Elgin_Verifica_iRetorno_Impressora.
    ''' </summary>
    Declare Function Elgin_AbreComprovanteNaoFiscalVinculadoMFD Lib "Elgin.dll" (ByVal nomeDoMeioDePagamento As String, ByVal valor As String, ByVal numeroDoCupomVinculado As String, ByVal nomeDoBanco As String, ByVal numeroDaAgencia As String, ByVal numeroDaConta As String) As Integer
    Declare Function Elgin_AbreCupom Lib "Elgin.dll" (ByVal Parametro1 As String) As Integer
    Declare Function Elgin_AbreCupomMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As String) As Integer
    ''' <summary>
    ''' Takes no arguments, so the port it opens cannot be chosen from this signature.
    ''' </summary>
    Declare Function Elgin_AbrePortaSerial Lib "Elgin.dll" () As Integer
    Declare Function Elgin_AbreRelatorioGerencial Lib "Elgin.dll" () As Integer
    Declare Function Elgin_AcionaGaveta Lib "Elgin.dll" () As Integer
    Declare Function Elgin_AcrescimoDescontoItemMFD Lib "Elgin.dll" (ByVal Item As String, ByVal tipoDesconto As String, ByVal tipoValor As String, ByVal Valor As String) As Integer
    Declare Function Elgin_CGC_IE Lib "Elgin.dll" (ByVal Nr_CNPJ_Empresa As String, ByVal Nr_Inscricao_Estadual_Empresa As String) As Integer
    Declare Function Elgin_CancelaAcrescimoDescontoItemMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_CancelaCupom Lib "Elgin.dll" () As Integer
    Declare Function Elgin_CancelaItemGenerico Lib "Elgin.dll" (ByVal Cod_Item As String) As Integer
    Declare Function Elgin_CancelaRecebimentoNaoFiscalMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As String) As Integer
    Declare Function Elgin_ClicheProprietario Lib "Elgin.dll" (ByVal Ds_Cabecalho_Empresa As String) As Integer
    Declare Function Elgin_ContadorCupomFiscalMFD Lib "Elgin.dll" (ByVal vNrFab As String) As Integer
    Declare Function Elgin_DadosUltimaReducao Lib "Elgin.dll" (ByVal DadosECF As String) As Integer
    Declare Function Elgin_DadosUltimaReducaoMFD Lib "Elgin.dll" (ByVal DadosReducaoZ As String) As Integer
    Declare Function Elgin_DataHoraImpressora Lib "Elgin.dll" (ByVal Data_Impressora As String, ByVal Hora_Impressora As String) As Integer
    Declare Function Elgin_DataHoraReducao Lib "Elgin.dll" (ByVal DataMov As String, ByVal HoraMov As String) As Integer
    Declare Function Elgin_DataHoraSoftwareBasico Lib "Elgin.dll" (ByVal VB6 As String, ByVal VB7 As String) As Integer
    Declare Function Elgin_DataHoraUltimoDocumentoMFD Lib "Elgin.dll" (ByVal vDataHora As String) As Integer
    Declare Function Elgin_DataMovimentoUltimaReducaoMFD Lib "Elgin.dll" (ByVal dataUltimaReducao As String) As Integer
    Declare Function Elgin_DownloadMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As String, ByVal Parametro4 As String, ByVal Parametro5 As String) As Integer
    Declare Function Elgin_FechaComprovanteNaoFiscalVinculado Lib "Elgin.dll" () As Integer
    Declare Function Elgin_FechaPortaSerial Lib "Elgin.dll" () As Integer
    Declare Function Elgin_FechaRelatorioGerencial Lib "Elgin.dll" () As Integer
    ''' <summary>
    ''' Flags_Fiscais is ByRef, so the DLL receives the address of the caller's Integer and can
    ''' write the fiscal flags back into it, separately from the status code it returns.
    ''' </summary>
    Declare Function Elgin_FlagsFiscais Lib "Elgin.dll" (ByRef Flags_Fiscais As Integer) As Integer
    Declare Function Elgin_FormatoDadosMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As String, ByVal Parametro4 As String, ByVal Parametro5 As String, ByVal Parametro6 As String, ByVal Parametro7 As String) As Integer
    ''' <summary>
    ''' Parametro3 and Parametro4 are passed ByVal as Integers, unlike the String parameters around
    ''' them, so callers must supply numeric values here rather than text.
    ''' </summary>
    Declare Function Elgin_GeraRFDBinario Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As Integer, ByVal Parametro4 As Integer, ByVal TotParcial As String) As Integer
    Declare Function Elgin_GrandeTotal Lib "Elgin.dll" (ByVal Vl_GT As String) As Integer
    Declare Function Elgin_HabilitaDesabilitaRetornoEstendidoMFD Lib "Elgin.dll" (ByVal Parametro1 As String) As Integer
    Declare Function Elgin_ImprimeConfiguracoesImpressora Lib "Elgin.dll" () As Integer
    Declare Function Elgin_LeBalanca Lib "Elgin.dll" (ByVal strPorta As String, ByVal strBaud As String, ByVal PesoLido As String) As Integer
    Declare Function Elgin_LeituraMemoriaFiscalData Lib "Elgin.dll" (ByVal Retorno_Arquivo_Daruma As String, ByVal Retorno_Arquivo As String, ByVal iRetorno_Protecao As String) As Integer
    Declare Function Elgin_LeituraMemoriaFiscalReducao Lib "Elgin.dll" (ByVal iRetorno_Protecao As String, ByVal Retorno_Arquivo As String, ByVal Retorno_Arquivo_Daruma As String) As Integer
    Declare Function Elgin_LeituraMemoriaFiscalSerialData Lib "Elgin.dll" (ByVal Retorno_Arquivo_Daruma As String, ByVal Retorno_Arquivo As String, ByVal iRetorno_Protecao As String) As Integer
    Declare Function Elgin_LeituraMemoriaFiscalSerialReducao Lib "Elgin.dll" (ByVal iRetorno_Protecao As String, ByVal Retorno_Arquivo As String, ByVal Retorno_Arquivo_Daruma As String) As Integer
    Declare Function Elgin_LeituraX Lib "Elgin.dll" () As Integer
    Declare Function Elgin_MarcaModeloTipoImpressoraMFD Lib "Elgin.dll" (ByVal Modelo As String, ByVal Tipo As String, ByVal TipoECF As String) As Integer
    Declare Function Elgin_NomeiaRelatorioGerencialMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_NomeiaTotalizadorNaoSujeitoIcms Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_NumeroCupom Lib "Elgin.dll" (ByVal COO As String) As Integer
    Declare Function Elgin_NumeroSerie Lib "Elgin.dll" (ByVal Nr_Fabricacao As String) As Integer
    ''' <summary>
    ''' Parametro2 is an Integer passed by value, while the rate itself goes as an ANSI string.
    ''' </summary>
    Declare Function Elgin_ProgramaAliquota Lib "Elgin.dll" (ByVal Aliquota As String, ByVal Parametro2 As Integer) As Integer
    Declare Function Elgin_ProgramaArredondamento Lib "Elgin.dll" () As Integer
    Declare Function Elgin_ProgramaFormaPagamentoMFD Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_ProgramaHorarioVerao Lib "Elgin.dll" () As Integer
    Declare Function Elgin_ProgramaIdAplicativoMFD Lib "Elgin.dll" (ByVal Parametro1 As String) As Integer
    Declare Function Elgin_ProgramaTruncamento Lib "Elgin.dll" () As Integer
    Declare Function Elgin_RecebimentoNaoFiscal Lib "Elgin.dll" (ByVal Ds_Indice_Totalizador_Nao_Fiscal As String, ByVal X_Valor As String, ByVal FormaPagamento As String) As Integer
    Declare Function Elgin_ReducaoZ Lib "Elgin.dll" (ByVal Data As String, ByVal Hora As String) As Integer
    Declare Function Elgin_RelatorioGerencial Lib "Elgin.dll" (ByVal Documento_Total As String) As Integer
    ''' <summary>
    ''' iRetorno is ByRef, so the DLL can write a code into the caller's variable. The function
    ''' result remains a separate status code.
    ''' </summary>
    Declare Function Elgin_RetornoImpressora Lib "Elgin.dll" (ByRef iRetorno As Integer, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_Sangria Lib "Elgin.dll" (ByVal valor_elgin As String) As Integer
    ''' <summary>
    ''' iRec is ByRef, so the extended status arrives in the caller's Integer, not in the return
    ''' value.
    ''' </summary>
    Declare Function Elgin_StatusEstendidoMFD Lib "Elgin.dll" (ByRef iRec As Integer) As Integer
    Declare Function Elgin_SubTotal Lib "Elgin.dll" (ByVal Str_Subtotal_Venda As String) As Integer
    Declare Function Elgin_Suprimento Lib "Elgin.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function Elgin_UsaComprovanteNaoFiscalVinculado Lib "Elgin.dll" (ByVal vbNewLine As String) As Integer
    ''' <summary>
    ''' All four parameters are ByRef. One call fills the caller's iAck, iSt1, iSt2 and iSt3
    ''' variables, and the Integer result is still the status of the call itself.
    ''' </summary>
    Declare Function Elgin_VerificaEstadoImpressoraMFD Lib "Elgin.dll" (ByRef iAck As Integer, ByRef iSt1 As Integer, ByRef iSt2 As Integer, ByRef iSt3 As Integer) As Integer
    Declare Function Elgin_VerificaFormasPagamento Lib "Elgin.dll" (ByVal Dados_ECF As String) As Integer
    Declare Function Elgin_VerificaImpressoraLigada Lib "Elgin.dll" () As Integer
    Declare Function Elgin_VerificaTotalizadoresNaoFiscais Lib "Elgin.dll" (ByVal RetornoTotalizadores As String) As Integer
    ''' <summary>
    ''' wZPendente is ByRef, so the pending-reduction indicator is written into the caller's
    ''' variable.
    ''' </summary>
    Declare Function Elgin_VerificaZPendente Lib "Elgin.dll" (ByRef wZPendente As Integer) As Integer
    ''' <summary>
    ''' The only parameter is a String passed ByVal, and the result is the usual Integer status
    ''' code.
    ''' </summary>
    Declare Function Elgin_VersaoFirmware Lib "Elgin.dll" (ByVal VB5 As String) As Integer

    ''' <summary>
    ''' Checks the code the caller left in iRetorno after an Elgin.dll call. 1 is success; any
    ''' other code is shown to the operator with the name of the function that returned it.
    ''' </summary>
    Public Function Elgin_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean

        ' Every branch except Case 1 assigns StRetorno before the MsgBox, so it is always set when
        ' the dialog is shown.
        Dim StRetorno As String

        ' iRetorno is not a parameter of this function. It is read from wherever the caller stored
        ' the last Elgin.dll result, so this check must come right after that call, before another
        ' call changes the value. For example, iRetorno = -6 selects the disconnected-printer
        ' text, and iRetorno = 1 ends the check at once.
        Select Case iRetorno
            ' Success returns immediately with no dialog, so the operator sees nothing when a call
            ' works.
            Case 1 : Return True
            ' A code of 0 is reported as a communication error, not as success. Only the value 1
            ' counts as success here.
            Case 0 : StRetorno = "Erro de comunicação."
            Case -2 : StRetorno = "Parâmetro inválido."
            Case -3 : StRetorno = "Alíquota não programada."
            Case -4 : StRetorno = "Arquivo de inicialização não encontrado."
            Case -5 : StRetorno = "Erro ao abrir a porta de comunicação."
            Case -6 : StRetorno = "Impressora desligada ou cabo de comunicação desconectado."
            ' This branch catches every code not listed, including -1 and any positive value other
            ' than 1. String concatenation turns the number into text, so iRetorno = -1 produces
            ' "Erro -1." and iRetorno = 7 produces "Erro 7."
            Case Else : StRetorno = "Erro " & iRetorno & "."
        End Select

        ' The message is the error text, then a blank line, then "Função: " followed by Ds_Funcao,
        ' under the application's title with a critical icon and only an OK button. MsgBox is
        ' modal, so the calling code stops here until the operator closes the dialog.
        MsgBox(StRetorno & vbCrLf & vbCrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
        ' False is returned only after the operator has dismissed the message, and it carries no
        ' error code. A caller that needs the numeric code must still read iRetorno itself.
        Return False

    End Function

End Module
