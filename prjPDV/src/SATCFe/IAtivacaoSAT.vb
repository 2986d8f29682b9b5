' Contract for an activation record scoped by company and filial, with audit fields and device
' operations. Each operation takes no parameters and returns a string. CarregarDadosAtivacao
' returns an IAtivacaoSAT for a company and filial pair.
Namespace SATCFe
Public Interface IAtivacaoSAT
   Property Cd_Id As Integer
   Property Cd_Empresa As Integer
   Property Cd_Filial As Integer
   Property Nr_CnpjCpf As String
   Property Nr_CnpjCpf_Entidade As String
   Property Cd_Equipamento As Integer
   Property Cd_Ativacao As String
   Property Cd_UF_IBGE As Integer
   Property Nr_Subcomando As Integer
   Property Ds_CSR As String
   Property Cd_Usuario As Integer
   Property Ds_Login As String
   Property Dt_Cadastro As Date
   Property Ds_LoginAt As String
   Property Cd_UsuarioAt As Integer
   Property Dt_Atualizacao As Date
   ''' <summary>
   ''' Cd_Ativacao_Novo and Cd_Motivo are held on the record next to Cd_Ativacao, so both the
   ''' current and the new code can be kept at once.
   ''' </summary>
   Property Cd_Ativacao_Novo As String
   Property Cd_Motivo As Integer
   Property X_Ativado As Boolean
   Property Layout As String
   Property Ativo As Boolean
   Function AtivarEquipamentoSAT() As String
   Function ConsultarSAT() As String
   Function ConsultarStatusOperacional() As String
   Function TesteFimAFim() As String
   Function ConsultarNumeroSessao() As String
   Function TrocarCodigoDeAtivacao() As String
   ''' <summary>
   ''' Returns an IAtivacaoSAT rather than filling the caller, so the loaded data may arrive in a
   ''' different instance.
   ''' </summary>
   Function CarregarDadosAtivacao(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAtivacaoSAT
   Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String
   Function ValidarDados(ByVal Obj As Object) As Boolean
End Interface
End Namespace
