''' <summary>
''' Elgin.dll functions that this program calls. A return of 1 is success.
''' </summary>
Module Elgin_ECF

    Declare Function Elgin_ProgramaAliquota Lib "Elgin.dll" (ByVal Aliquota As String, ByVal ICMS_ISS As Integer) As Integer
    Declare Function Elgin_ProgramaFormaPagamentoMFD Lib "Elgin.dll" (ByVal FormaPagto As String, ByVal OperacaoTef As String) As Integer
    Declare Function Elgin_NomeiaRelatorioGerencialMFD Lib "Elgin.dll" (ByVal Indice As String, ByVal Descricao As String) As Integer
    Declare Function Elgin_NomeiaTotalizadorNaoSujeitoIcms Lib "Elgin.dll" (ByVal Indice As Integer, ByVal Totalizador As String) As Integer
    Declare Function Elgin_VerificaEstadoImpressoraMFD Lib "Elgin.dll" (ByRef ACK As Integer, ByRef ST1 As Integer, ByRef ST2 As Integer, ByRef ST3 As Integer) As Integer
    Declare Function Elgin_LeituraX Lib "Elgin.dll" () As Integer
    Declare Function Elgin_ReducaoZ Lib "Elgin.dll" (ByVal Data As String, ByVal Hora As String) As Integer

    ''' <summary>
    ''' Checks the code the caller left in iRetorno. Returns True for 1; any other code is shown
    ''' to the operator with the function name and logged in frm_ConfigECF_PDV.
    ''' </summary>
    Public Function Elgin_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String) As Boolean
        Dim StRetorno As String = ""

        Select Case iRetorno
            Case 1 : Return True
            Case 0 : StRetorno = "Erro de comunicação."
            Case -2 : StRetorno = "Parâmetro inválido."
            Case -3 : StRetorno = "Alíquota não programada."
            Case -5 : StRetorno = "Erro ao abrir a porta de comunicação."
            Case -6 : StRetorno = "Impressora desligada ou cabo de comunicação desconectado."
            Case Else : StRetorno = "Erro " & iRetorno & "."
        End Select

        MsgBox(StRetorno & vbCrLf & vbCrLf & "Função: " & Ds_Funcao, MsgBoxStyle.Critical, My.Application.Info.Title)
        frm_ConfigECF_PDV.lb_Log.Text = StRetorno
        Return False
    End Function

End Module
