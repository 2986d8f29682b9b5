Namespace Mivorio.Empresarial.Entities

    ''' <summary>A state registration (IE) the branch holds as ICMS tax substitute in another state.</summary>
    Public Class Inscricao_Substituto_Tributario_Filial
        Public Cd_Empresa As Int32
        Public Cd_Filial As Int32
        Public Cd_Item As Int32
        Public Cd_Estado As Int32
        Public Nr_IE As String
        Public Ds_UF As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.Enumeradores

    ''' <summary>The TEF solution a dedicated-TEF sale goes through.</summary>
    Public Enum TipoTef
        Sitef = 0
        Cferede = 1
    End Enum

End Namespace
