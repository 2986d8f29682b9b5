''' <summary>
''' InterfaceEpson.dll functions that this program calls (the Epson fiscal printer driver). Unlike
''' the other drivers, a return of 0 is success.
''' </summary>
Module Epson_ECF

    ''' <summary>
    ''' Every entry point below returns a 32-bit Integer status, and none has a CharSet modifier, so
    ''' String arguments are marshalled as ANSI. The DLL is found and loaded on the first call to
    ''' any of them. If it cannot be loaded, that call throws an exception instead of returning a
    ''' status, so there is no code to pass to Epson_Verifica_iRetorno_Impressora.
    ''' </summary>
    Declare Function EPSON_Config_Aliquota Lib "InterfaceEpson.dll" (ByVal Valor_Aliquota As String, ByVal Parametro2 As Boolean) As Integer
    ''' <summary>
    ''' Boolean parameters, here and in the Fechar and Cancelar calls, use the default marshalling
    ''' of a 4-byte Win32 BOOL, so True arrives at the DLL as 1 and False as 0.
    ''' </summary>
    Declare Function EPSON_Config_Forma_Pagamento Lib "InterfaceEpson.dll" (ByVal Parametro1 As Boolean, ByVal Parametro2 As String, ByVal Parametro3 As String) As Integer
    Declare Function EPSON_Config_Horario_Verao Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_Config_Mensagem_Aplicacao_Auto Lib "InterfaceEpson.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function EPSON_Config_Relatorio_Gerencial Lib "InterfaceEpson.dll" (ByVal Ds_Relatorio As String) As Integer
    Declare Function EPSON_Config_Totalizador_NaoFiscal Lib "InterfaceEpson.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String) As Integer
    Declare Function EPSON_Fiscal_Abrir_Cupom Lib "InterfaceEpson.dll" (ByVal Parametro1 As String, ByVal Parametro2 As String, ByVal Parametro3 As String, ByVal Parametro4 As String, ByVal Parametro5 As Integer) As Integer
    Declare Function EPSON_Fiscal_Cancelar_Cupom Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item Lib "InterfaceEpson.dll" (ByVal Parametro1 As Boolean) As Integer
    Declare Function EPSON_Fiscal_Cancelar_Item Lib "InterfaceEpson.dll" (ByVal Item_4Digitos As String) As Integer
    Declare Function EPSON_Fiscal_Desconto_Acrescimo_Item Lib "InterfaceEpson.dll" (ByVal Item As String, ByVal Parametro2 As Integer, ByVal Parametro3 As Boolean, ByVal Parametro4 As Boolean) As Integer
    Declare Function EPSON_Fiscal_Obter_SubTotal Lib "InterfaceEpson.dll" (ByVal Str_Subtotal_Venda As String) As Integer
    Declare Function EPSON_Impressora_Abrir_Gaveta Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_Impressora_Cortar_Papel Lib "InterfaceEpson.dll" () As Integer
    ''' <summary>
    ''' Parametro2 is ByRef, so the DLL receives the address of the caller's Integer and may write
    ''' into it. The caller must pass a variable to see that value. A literal or an expression goes
    ''' through a temporary copy, and any change to it is lost.
    ''' </summary>
    Declare Function EPSON_NaoFiscal_Abrir_CCD Lib "InterfaceEpson.dll" (ByVal Parametro0 As String, ByVal Parametro1 As String, ByRef Parametro2 As Integer, ByVal Parametro3 As String) As Integer
    Declare Function EPSON_NaoFiscal_Abrir_Comprovante Lib "InterfaceEpson.dll" (ByVal sComprovante As String, ByVal lValor As String, ByVal vr_Codigo_Item As String, ByVal X_Indice_Totalizador As String, ByVal Parametro5 As Integer) As Integer
    Declare Function EPSON_NaoFiscal_Abrir_Relatorio_Gerencial Lib "InterfaceEpson.dll" (ByVal Comando As String) As Integer
    Declare Function EPSON_NaoFiscal_Cancelar_Comprovante Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_NaoFiscal_Fechar_CCD Lib "InterfaceEpson.dll" (ByVal Parametro1 As Boolean) As Integer
    Declare Function EPSON_NaoFiscal_Fechar_Comprovante Lib "InterfaceEpson.dll" (ByVal Parametro1 As Boolean) As Integer
    Declare Function EPSON_NaoFiscal_Fechar_Relatorio_Gerencial Lib "InterfaceEpson.dll" (ByVal Parametro1 As Boolean) As Integer
    ''' <summary>
    ''' This has the same signature as EPSON_NaoFiscal_Sangria, so calling one in place of the other
    ''' still compiles. Only the function name tells them apart.
    ''' </summary>
    Declare Function EPSON_NaoFiscal_Fundo_Troco Lib "InterfaceEpson.dll" (ByVal ValorNumerico As String, ByVal Parametro2 As Integer) As Integer
    ''' <summary>
    ''' Five Integer parameters come before the String, so swapping two of them compiles without
    ''' complaint. Only argument position gives each one its meaning.
    ''' </summary>
    Declare Function EPSON_NaoFiscal_Imprimir_Codigo_Barras Lib "InterfaceEpson.dll" (ByVal Parametro1 As Integer, ByVal Parametro2 As Integer, ByVal Parametro3 As Integer, ByVal Parametro4 As Integer, ByVal Parametro5 As Integer, ByVal ContPar As String) As Integer
    Declare Function EPSON_NaoFiscal_Imprimir_Linha Lib "InterfaceEpson.dll" (ByVal Texto As String) As Integer
    Declare Function EPSON_NaoFiscal_Imprimir_LinhaEX Lib "InterfaceEpson.dll" (ByVal Documento_Total As String) As Integer
    Declare Function EPSON_NaoFiscal_Pagamento Lib "InterfaceEpson.dll" (ByVal FormaPagamento As String, ByVal Param3 As String, ByVal Parametro As Integer, ByVal Param4 As String, ByVal Param2 As String) As Integer
    Declare Function EPSON_NaoFiscal_Sangria Lib "InterfaceEpson.dll" (ByVal ValorNumerico As String, ByVal Parametro2 As Integer) As Integer
    Declare Function EPSON_NaoFiscal_Vender_Item Lib "InterfaceEpson.dll" (ByVal X_Indice_Totalizador As String, ByVal vr_Codigo_Item As String, ByVal Parametro3 As Integer) As Integer
    Declare Function EPSON_Obter_Cliche_Usuario Lib "InterfaceEpson.dll" (ByVal Ds_Retorno_Cabecalho As String) As Integer
    Declare Function EPSON_Obter_Contadores Lib "InterfaceEpson.dll" (ByVal Texto As String) As Integer
    Declare Function EPSON_Obter_Dados_Impressora Lib "InterfaceEpson.dll" (ByVal Retorno As String) As Integer
    Declare Function EPSON_Obter_Dados_Jornada Lib "InterfaceEpson.dll" (ByVal conteudoResposta As String) As Integer
    ''' <summary>
    ''' Of its four Integer parameters only Ind_Escolha is ByRef, so it alone can carry a value back
    ''' from the DLL to the caller.
    ''' </summary>
    Declare Function EPSON_Obter_Dados_MF_MFD Lib "InterfaceEpson.dll" (ByVal Dt_Inicial As String, ByVal Dt_Final As String, ByRef Ind_Escolha As Integer, ByVal Tipo_Geracao As Integer, ByVal Opcao_Completa_Somatorio As Integer, ByVal Opcao_Gera_Cotepe As Integer, ByVal Nm_Arquivo_Epson As String) As Integer
    Declare Function EPSON_Obter_Dados_Ultima_RZ Lib "InterfaceEpson.dll" (ByVal DadosECF As String) As Integer
    Declare Function EPSON_Obter_Dados_Usuario Lib "InterfaceEpson.dll" (ByVal Nr_Serie0 As String) As Integer
    Declare Function EPSON_Obter_Data_Hora_Jornada Lib "InterfaceEpson.dll" (ByVal Vetor_Data_Abertura As String) As Integer
    Declare Function EPSON_Obter_Estado_Cupom Lib "InterfaceEpson.dll" (ByVal X_Estado As String) As Integer
    ''' <summary>
    ''' Horario_Verao is ByRef, so the DLL can write into the caller's variable. The Integer return
    ''' value is still the status that goes to the iRetorno check.
    ''' </summary>
    Declare Function EPSON_Obter_Estado_Horario_Verao Lib "InterfaceEpson.dll" (ByRef Horario_Verao As Integer) As Integer
    Declare Function EPSON_Obter_GT Lib "InterfaceEpson.dll" (ByVal Vl_GT As String) As Integer
    Declare Function EPSON_Obter_Hora_Relogio Lib "InterfaceEpson.dll" (ByVal Data_Impressora As String) As Integer
    Declare Function EPSON_Obter_Informacao_Ultimo_Documento Lib "InterfaceEpson.dll" (ByVal RetornoECF_Parcial_Analitico As String) As Integer
    Declare Function EPSON_Obter_Tabela_NaoFiscais Lib "InterfaceEpson.dll" (ByVal RetornoLeituraFormas As String) As Integer
    Declare Function EPSON_Obter_Tabela_Pagamentos Lib "InterfaceEpson.dll" (ByVal Dados_ECF As String) As Integer
    Declare Function EPSON_Obter_Tabela_Relatorios_Gerenciais Lib "InterfaceEpson.dll" (ByVal Relatorios As String) As Integer
    Declare Function EPSON_Obter_Total_Acrescimos Lib "InterfaceEpson.dll" (ByVal Total_Acrescimos As String) As Integer
    Declare Function EPSON_Obter_Total_Bruto Lib "InterfaceEpson.dll" (ByVal Total_Brutos As String) As Integer
    Declare Function EPSON_Obter_Total_Cancelado Lib "InterfaceEpson.dll" (ByVal Total_Cancelados As String) As Integer
    Declare Function EPSON_Obter_Total_Descontos Lib "InterfaceEpson.dll" (ByVal Total_Descontos As String) As Integer
    Declare Function EPSON_Obter_Versao_SWBasico Lib "InterfaceEpson.dll" (ByVal VB5 As String, ByVal VB6 As String) As Integer
    Declare Function EPSON_RelatorioFiscal_Abrir_Dia Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_RelatorioFiscal_LeituraX Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_RelatorioFiscal_Leitura_MF Lib "InterfaceEpson.dll" (ByVal Retorno_Arquivo As String, ByVal Retorno_Arquivo_Daruma As String, ByVal Parametro3 As Integer, ByVal Retorno_Arquivo_EPSON As String, ByVal VtDados_5 As String, ByVal VtDados_6 As String, ByVal Parametro7 As Integer) As Integer
    Declare Function EPSON_RelatorioFiscal_RZ Lib "InterfaceEpson.dll" (ByVal parametros As String, ByVal resposta As String, ByVal Parametro3 As Integer, ByVal wTipo_RZ As String) As Integer
    ''' <summary>
    ''' Nr_Bits is passed ByRef, and the port is passed as a String rather than an Integer. Like
    ''' every other call here, opening and closing the port report through the returned status.
    ''' </summary>
    Declare Function EPSON_Serial_Abrir_Porta Lib "InterfaceEpson.dll" (ByRef Nr_Bits As Integer, ByVal Nr_Porta As String) As Integer
    Declare Function EPSON_Serial_Fechar_Porta Lib "InterfaceEpson.dll" () As Integer

    ''' <summary>Return codes of InterfaceEpson.dll: 0 is success.</summary>
    Public Enum Epson_RETORNO_STATUS
        ''' <summary>
        ''' EpsonOK is the only member. Epson_Verifica_iRetorno_Impressora compares iRetorno with
        ''' the literal 0 rather than with this member, so the two are kept in step by hand.
        ''' </summary>
        EpsonOK = 0
    End Enum

    ''' <summary>
    ''' Checks the code the caller left in iRetorno after an InterfaceEpson.dll call. 0 is
    ''' success; any other code is shown to the operator with the name of the function.
    ''' </summary>
    Public Function Epson_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean

        ' iRetorno is only read here, never set. The caller must store the DLL's return value in
        ' it before calling. Otherwise this checks whatever code an earlier call left behind.
        If iRetorno = 0 Then Return True

        ' Hex shows the code in hexadecimal, so a return of 255 appears as "Erro FF." and -1
        ' appears as FFFFFFFF. MsgBox is modal, so False comes back only after the operator closes
        ' the box, and the caller decides what happens next.
        MsgBox("Erro " & Hex(iRetorno) & "." & vbCrLf & vbCrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
        Return False

    End Function

End Module
