' Contract for an association record scoped by company and filial codes, carrying audit fields for
' the creating and updating user. AssociarAssinatura takes four strings and returns one string,
' and CarregarDadosAssinatura returns an IAssociacaoACSAT for a company and filial pair.
Namespace SATCFe
Public Interface IAssociacaoACSAT
   Property Cd_Id As Integer
   Property Cd_Empresa As Integer
   Property Ds_Empresa As String
   Property Cd_Filial As Integer
   Property Ds_Filial As String
   Property Cd_Ativacao As String
   Property Cd_Usuario As Integer
   Property Ds_Login As String
   Property Dt_Cadastro As Date
   Property Ds_LoginAt As String
   Property Cd_UsuarioAt As Integer
   Property Dt_Atualizacao As Date
   Property Ds_Assinatura As String
   Property Nr_CnpjCpf As String

   Function AssociarAssinatura(ByVal CodEquipamento As String, ByVal CodAtivacao As String, ByVal CnpjContribuinte As String, ByVal Assinatura As String) As String
   Function CarregarDadosAssinatura(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAssociacaoACSAT
   ''' <summary>
   ''' Both validators take an untyped Object; ValidarCampo yields a string for one named field,
   ''' while ValidarDados gives a single Boolean for the whole object.
   ''' </summary>
   Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String
   Function ValidarDados(ByVal Obj As Object) As Boolean
End Interface
End Namespace
