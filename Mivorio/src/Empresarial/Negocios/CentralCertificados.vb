Imports System.Security.Cryptography.X509Certificates
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Bibliotecas.Criptografias
Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Entities.CentralCertificados

    ''' <summary>The certificate centre: one digital certificate, kept in the database, signs for every terminal.</summary>
    Public Interface ICentralCertificadosServico
        ''' <summary>Whether the centre is active (Nothing when it was never set up).</summary>
        Function ObterUsoCentralCertificados() As Boolean?
        ''' <summary>The centre's certificate; an empty one (Handle 0) when there is none.</summary>
        Function ObterCertificadoParaAssinatura() As X509Certificate2
        Sub DesabilitarCentralCertificados()
    End Interface

    ''' <summary>
    ''' The certificate centre kept in TBL_CONFIGURACOES_CENTRAL_CERTIFICADOS: X_ATIVO, the PFX in
    ''' Base64 (DS_CERTIFICADO) and its password ciphered by CriptografiaServico (DS_SENHA).
    ''' </summary>
    Public Class CentralCertificadosServico
        Implements ICentralCertificadosServico

        Private ReadOnly Property Repositorio As RepositorioBaseAdodb
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        Public Function ObterUsoCentralCertificados() As Boolean? Implements ICentralCertificadosServico.ObterUsoCentralCertificados
            Return Repositorio.BuscarPorQuery(Of Boolean?)("SELECT X_ATIVO FROM DBO.TBL_CONFIGURACOES_CENTRAL_CERTIFICADOS")
        End Function

        Public Function ObterCertificadoParaAssinatura() As X509Certificate2 Implements ICentralCertificadosServico.ObterCertificadoParaAssinatura
            Dim dados As Object = Repositorio.BuscarPorQuery("SELECT DS_CERTIFICADO, DS_SENHA FROM DBO.TBL_CONFIGURACOES_CENTRAL_CERTIFICADOS WHERE X_ATIVO = 1")
            If dados Is Nothing OrElse String.IsNullOrEmpty(dados.DS_CERTIFICADO) Then Return New X509Certificate2()
            Return New X509Certificate2(Convert.FromBase64String(dados.DS_CERTIFICADO), New CriptografiaServico().Decifra(dados.DS_SENHA), X509KeyStorageFlags.MachineKeySet)
        End Function

        Public Sub DesabilitarCentralCertificados() Implements ICentralCertificadosServico.DesabilitarCentralCertificados
            Repositorio.ExecutarComando("UPDATE DBO.TBL_CONFIGURACOES_CENTRAL_CERTIFICADOS SET X_ATIVO = 0")
        End Sub

    End Class

End Namespace
