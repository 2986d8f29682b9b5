' Contract for a certificate record scoped by company and filial, with audit fields.
' Ds_Certificado holds the certificate text, and EnviarCertificadoSAT returns a string result.
Namespace SATCFe
Public Interface ICertificadoSAT
   Property Cd_Id As Integer
   Property Cd_Empresa As Integer
   Property Cd_Filial As Integer
   Property Cd_Ativacao As String
   Property Cd_Usuario As Integer
   Property Ds_Login As String
   Property Dt_Cadastro As Date
   Property Ds_LoginAt As String
   Property Cd_UsuarioAt As Integer
   Property Dt_Atualizacao As Date
   Property Ds_Certificado As String
   Function EnviarCertificadoSAT() As String
   Function CarregarDadosCertificado(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As ICertificadoSAT
   Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String
   Function ValidarDados(ByVal Obj As Object) As Boolean
   ''' <summary>
   ''' Unlike IAssociacaoACSAT.AssociarAssinatura, this version puts the activation code first,
   ''' takes the equipment code as Integer and returns a String array.
   ''' </summary>
   Function AssociarAssinatura(ByVal CodigoAtivacao As String, ByVal CodigoEquipamento As Integer, ByVal CNPJValue As String, ByVal AssinaturaCNPJs As String) As String()
End Interface
End Namespace
