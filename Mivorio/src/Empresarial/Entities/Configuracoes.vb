Imports Mivorio.Empresarial.Entities.Usuarios

Namespace Mivorio.Empresarial.Entities.Configuracoes

    ''' <summary>One connection of conexao.xml (a "conection_NOME" node).</summary>
    Public Class ConexaoConfiguracao
        Public Property Nome As String
        Public Property Servidor As String
        Public Property NomeBanco As String
        Public Property NomeUsuario As String
        ''' <summary>The database password, deciphered.</summary>
        Public Property SenhaBanco As String
        Public Property AmbientePAF As [Enum].AmbientePAF = [Enum].AmbientePAF.Homologacao
        Public Property CodigoCaixa As Integer?
        Public Property NomeImpressoraNaoFiscal As String
        Public Property CodigoLocalBancoDadosPafNfce As Integer
        Public Property CodigoExecucaoBancoDadosPafNfce As Integer
    End Class

    ''' <summary>The fiscal printer model the terminal works with.</summary>
    Public Class ConfiguracaoImpressora
        Public Property Codigo As Integer
        Public Property Descricao As String
    End Class

    ''' <summary>What a successful login hands to the program.</summary>
    Public Class DadosLogin
        Public Property ConexaoConfiguracao As ConexaoConfiguracao
        Public Property Usuario As Usuario
        Public Property ConfiguracaoImpressora As ConfiguracaoImpressora
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Configuracoes.Enum

    ''' <summary>The PAF/SEFAZ environment (1 production, 2 homologation).</summary>
    Public Enum AmbientePAF
        Producao = 1
        Homologacao = 2
    End Enum

End Namespace

Namespace Mivorio.Empresarial.Entities.Configuracoes

    ''' <summary>A server process of the program's session (SYSPROCESSES).</summary>
    Public Class InformacoesInstanciaConexao
        Public Property Spid As Long
        Public Property LoginTime As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.DadosConexao

    ''' <summary>The database a report logs on to.</summary>
    Public Class ConexaoDados
        Public Property ServerNameRelatorio As String
        Public Property DataBaseRealatorio As String
        Public Property UsuarioBanco As String
        Public Property SenhaBanco As String
    End Class

End Namespace
