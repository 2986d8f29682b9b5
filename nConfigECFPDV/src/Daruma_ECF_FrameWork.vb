''' <summary>
''' DarumaFrameWork.dll functions that this program calls, and the check that turns their return
''' code into a message. A return of 1 is success.
''' </summary>
Module Daruma_ECF_FrameWork

    Declare Function rCFVerificarStatus_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal cStatusCF As String, ByRef piStatusCF As Integer) As Integer
    Declare Function iLeituraX_ECF_Daruma Lib "DarumaFrameWork.dll" () As Integer
    Declare Function iReducaoZ_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal Inicial As String, ByVal Final As String) As Integer
    Declare Function confCadastrarPadrao_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal pszCadastrar As String, ByVal pszValor As String) As Integer
    Declare Function eRetornarAvisoErroUltimoCMD_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal Str_Msg_NumAviso As String, ByVal Str_Msg_NumErro As String) As Integer
    Declare Function eInterpretarRetorno_ECF_Daruma Lib "DarumaFrameWork.dll" (ByVal iErro As Integer, ByVal sMsg_Erro As String) As Integer

    ''' <summary>
    ''' Returns True only for a return of 1. Any other code shows the printer's messages and puts
    ''' the error text in the log of frm_ConfigECF_PDV.
    ''' </summary>
    Public Function DarumaFramework_Mostrar_Retorno_ECF(Retorno As Integer) As Boolean
        Dim msg1 As String = Space(200)
        Dim msg2 As String = Space(200)
        Dim msg3 As String = Space(200)

        Try
            If Retorno = 1 Then Return True

            iRetorno = eInterpretarRetorno_ECF_Daruma(Retorno, msg2)
            iRetorno = eRetornarAvisoErroUltimoCMD_ECF_Daruma(msg1, msg3)

            MsgBox("Retorno do Método:  " + msg2 + vbNewLine + vbNewLine + "Mensagem de Erro:  " + msg3 + vbNewLine + vbNewLine + "Mensagem de Aviso:  " + msg1, MsgBoxStyle.Critical, My.Application.Info.Title)
            frm_ConfigECF_PDV.lb_Log.Text = msg3
            Return False
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

End Module
