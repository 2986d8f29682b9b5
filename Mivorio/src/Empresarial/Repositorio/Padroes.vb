Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Padroes

Namespace Mivorio.Empresarial.Repositorio.Padroes

    Public Class PadroesRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        ''' <summary>The system-wide settings (the view's first row; defaults when it is empty).</summary>
        Public Function ObterConfiguracoesPadraoSistema() As ConfiguracoesPadraoSistema
            Return If(ObterEntidades(Of ConfiguracoesPadraoSistema)("1 = 1").FirstOrDefault(), New ConfiguracoesPadraoSistema())
        End Function

        ''' <summary>The installation's customisation (first row; empty when there is none).</summary>
        Public Function ObterConfiguracoesPersonalizacao() As ConfiguracoesPersonalizacao
            Return If(ObterEntidades(Of ConfiguracoesPersonalizacao)("1 = 1 ORDER BY CD_ID").FirstOrDefault(), New ConfiguracoesPersonalizacao())
        End Function

    End Class

End Namespace
