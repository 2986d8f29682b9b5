''' <summary>
''' InterfaceEpson.dll functions that this program calls. Unlike the other drivers, a return of 0
''' is success.
''' </summary>
Module Epson_ECF

    Declare Function EPSON_Config_Aliquota Lib "InterfaceEpson.dll" (ByVal pszTaxa As String, ByVal bTipoISS As Boolean) As Integer
    Declare Function EPSON_Config_Forma_Pagamento Lib "InterfaceEpson.dll" (ByVal bVinculado As Boolean, ByVal pszNumero As String, ByVal pszDescricao As String) As Integer
    Declare Function EPSON_Config_Relatorio_Gerencial Lib "InterfaceEpson.dll" (ByVal pszDescricao As String) As Integer
    Declare Function EPSON_Config_Totalizador_NaoFiscal Lib "InterfaceEpson.dll" (ByVal pszDescricao As String, ByVal pszNumero As String) As Integer
    Declare Function EPSON_Obter_Estado_Cupom Lib "InterfaceEpson.dll" (ByVal pszEstado As String) As Integer
    Declare Function EPSON_RelatorioFiscal_LeituraX Lib "InterfaceEpson.dll" () As Integer
    Declare Function EPSON_RelatorioFiscal_RZ Lib "InterfaceEpson.dll" (ByVal pszNumero As String, ByVal pszData As String, ByVal dwTipo As Integer, ByVal pszContador As String) As Integer

    ''' <summary>
    ''' Checks the code the caller left in iRetorno. Returns True for 0; any other code is shown
    ''' to the operator with the function name and logged in frm_ConfigECF_PDV.
    ''' </summary>
    Public Function Epson_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean
        If iRetorno = 0 Then Return True

        Dim StRetorno As String = "Erro " & Hex(iRetorno) & "."
        MsgBox(StRetorno & vbCrLf & vbCrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
        frm_ConfigECF_PDV.lb_Log.Text = StRetorno
        Return False
    End Function

End Module
