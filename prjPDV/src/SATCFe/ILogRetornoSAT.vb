' Data-only contract for one logged return: scope, user, session, time, method name and two code
' and message pairs.
Namespace SATCFe
Public Interface ILogRetornoSAT
   Property Cd_Id As Integer
   Property Cd_Empresa As Integer
   Property Cd_Filial As Integer
   Property Cd_Usuario As Integer
   Property Cd_Sessao As Integer
   ''' <summary>
   ''' DateTime is the same type as the Date used elsewhere in SATCFe.
   ''' </summary>
   Property Dt_Cadastro As DateTime
   Property Ds_Metodo As String
   Property Cd_Mensagem As Integer
   Property Ds_Mensagem As String
   Property Cd_Mensagem_Sefaz As Integer
   Property Ds_Mensagem_Sefaz As String
   Property Ds_Complemento_Retorno As String
End Interface
End Namespace
