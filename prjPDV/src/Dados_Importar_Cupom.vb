''' <summary>
''' Holds an entity's CPF/CNPJ number, name, address, code and state, plus a foreign flag, as public
''' fields. The full constructor copies each argument, with EhEstrangeiro False unless given, and
''' the empty constructor leaves all of them for the caller to set.
''' </summary>
Public Class Dados_Importar_Cupom  '*** 005 ***
    Public Nr_CPFCNPJ_Entidade As String
    Public Ds_Nome_Entidade As String
    Public Ds_Endereco_Entidade As String
    Public Cd_Entidade As String
    Public Ds_UF As String
    Public EhEstrangeiro As Boolean

    Public Sub New(_Nr_CPFCNPJ_Entidade As String, _Ds_Nome_Entidade As String, _Ds_Endereco_Entidade As String, _Cd_Entidade As String, _Ds_UF As String, Optional _ehEstrangeiro As Boolean = False)
        Nr_CPFCNPJ_Entidade = _Nr_CPFCNPJ_Entidade
        Ds_Nome_Entidade = _Ds_Nome_Entidade
        Ds_Endereco_Entidade = _Ds_Endereco_Entidade
        Cd_Entidade = _Cd_Entidade
        Ds_UF = _Ds_UF
        EhEstrangeiro = _ehEstrangeiro
    End Sub

    Public Sub New()
    End Sub
End Class
