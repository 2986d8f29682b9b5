Imports System.ComponentModel
Imports System.Security.Cryptography.X509Certificates

Partial Module Funcoes

    ''' <summary>
    ''' The text of an enum member's Description attribute (e.g. "AC-SAT/SEFAZ"), or the member's
    ''' name when it has none.
    ''' </summary>
    Public Function ObterDescricao(ByVal Valor As [Enum]) As String
        Dim Campo = Valor.GetType().GetField(Valor.ToString())
        Dim Atributo As DescriptionAttribute = If(Campo Is Nothing, Nothing, CType(Attribute.GetCustomAttribute(Campo, GetType(DescriptionAttribute)), DescriptionAttribute))
        Return If(Atributo Is Nothing, Valor.ToString(), Atributo.Description)
    End Function

    ''' <summary>
    ''' The certificate that signs and transmits the fiscal files: the one already chosen in this
    ''' session (Variaveis.Certificado_Digital); else the central certificate service's when it is
    ''' in use; else the one the user picks from the store, as CertificadosSAT.Get_Certificado_SAT does.
    ''' </summary>
    Public Function ObterCertificado() As X509Certificate2
        If Variaveis.Certificado_Digital.Handle = IntPtr.Zero Then
            If Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados.GetValueOrDefault Then
                Variaveis.Certificado_Digital = Variaveis.CentralCertificadosServico.ObterCertificadoParaAssinatura()
            Else
                Variaveis.Certificado_Digital = New SATCFe.CertificadosSAT.Certificado().Get_X509()
            End If
        End If
        Return Variaveis.Certificado_Digital
    End Function

End Module
