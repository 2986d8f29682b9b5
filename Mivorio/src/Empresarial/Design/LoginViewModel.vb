' Checks a login against the database chosen from conexao.xml. Entrar opens a short-lived ADO
' connection from the selected connection's fields and looks up the active user. It compares the
' user's stored ciphered password with the cipher of the typed one, then reads the terminal's
' printer model from config_pdv.xml. Only a full success fills DadosLoginRealizado, which the
' caller reads after Entrar returns True.
Imports System.Xml
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Bibliotecas.Criptografias
Imports Mivorio.Empresarial.Entities.Configuracoes
Imports Mivorio.Empresarial.Entities.Padroes.Enum
Imports Mivorio.Empresarial.Negocios.Configuracoes
Imports Mivorio.Empresarial.Repositorio.Usuarios

Namespace Mivorio.Empresarial.Design.ViewModels.Login

    ''' <summary>
    ''' The login screen: the user picks a connection of conexao.xml and types login and password;
    ''' a valid login leaves DadosLoginRealizado filled, a cancelled or failed one leaves it Nothing.
    ''' </summary>
    Public Class LoginViewModel

        ''' <summary>
        ''' Both XML files are resolved against the application's base directory, so the process's
        ''' current directory has no effect.
        ''' </summary>
        Private ReadOnly _pastaAplicacao As String

        ''' <summary>conexao.xml and config_pdv.xml are read from the program's folder.</summary>
        Public Sub New(ByVal sistema As Sistema, ByVal versao As String)
            Me.Sistema = sistema
            Me.Versao = versao
            _pastaAplicacao = AppDomain.CurrentDomain.BaseDirectory
            Conexoes = New ConexaoConfiguracaoServico(IO.Path.Combine(_pastaAplicacao, "conexao.xml")).LerArquivoConfiguracoes()
            ' With an empty conexao.xml this is Nothing, and Entrar then fails with its own
            ' message.
            ConexaoSelecionada = Conexoes.FirstOrDefault()
        End Sub

        Public ReadOnly Property Sistema As Sistema
        Public ReadOnly Property Versao As String
        Public ReadOnly Property Conexoes As List(Of ConexaoConfiguracao)
        Public Property ConexaoSelecionada As ConexaoConfiguracao
        Public Property Usuario As String
        Public Property Senha As String
        Public Property MensagemErro As String
        Public Property DadosLoginRealizado As DadosLogin

        ''' <summary>Checks the user on the selected connection; True when the login is valid.</summary>
        Public Function Entrar() As Boolean
            ' The result is cleared first, so an earlier success never survives a failed retry.
            DadosLoginRealizado = Nothing
            MensagemErro = String.Empty
            If ConexaoSelecionada Is Nothing Then
                MensagemErro = "Nenhuma conexão configurada em conexao.xml."
                Return False
            End If

            Dim conexao As New ADODB.Connection
            conexao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The database password goes into the connection string as stored in the connection
            ' entry, without deciphering.
            conexao.ConnectionString = String.Format("Provider=SQLOLEDB.1;Password={0};Persist Security Info=True;User ID={1};Initial Catalog={2};Data Source={3}",
                                                     ConexaoSelecionada.SenhaBanco, ConexaoSelecionada.NomeUsuario, ConexaoSelecionada.NomeBanco, ConexaoSelecionada.Servidor)
            ' Open is outside the Try: if it throws, the exception reaches the caller and the
            ' Finally close is not run.
            conexao.Open()
            Try
                Dim repositorio As New UsuarioRepositorio(New RepositorioBaseAdodb(conexao))
                ' A Nothing user name becomes an empty string, and surrounding spaces are trimmed
                ' before the lookup.
                Dim usuarioLogin = repositorio.ObterUsuarioAtivo(If(Usuario, "").Trim())
                If usuarioLogin Is Nothing Then
                    MensagemErro = "Nenhum Usuário com está Identificação."
                    Return False
                End If
                ' The typed password is ciphered and compared as text, so a match depends on Cifra
                ' giving the same output for the same input. A Nothing password is ciphered as an
                ' empty string.
                If repositorio.ObterSenhaCifrada(usuarioLogin.Codigo) <> New CriptografiaServico().Cifra(If(Senha, "")) Then
                    MensagemErro = "Senha do Usuário Inválida."
                    Return False
                End If
                DadosLoginRealizado = New DadosLogin With {
                    .ConexaoConfiguracao = ConexaoSelecionada,
                    .Usuario = usuarioLogin,
                    .ConfiguracaoImpressora = LerConfiguracaoImpressora()}
                Return True
            Finally
                ' Runs on every path after the connection opened, whether returning or throwing,
                ' so no connection is left open.
                conexao.Close()
            End Try
        End Function

        ''' <summary>The printer model of the terminal: the first child of //pdv in config_pdv.xml.</summary>
        Private Function LerConfiguracaoImpressora() As ConfiguracaoImpressora
            Dim configuracao As New ConfiguracaoImpressora
            Dim arquivo = IO.Path.Combine(_pastaAplicacao, "config_pdv.xml")
            If IO.File.Exists(arquivo) Then
                ' A Nothing resolver keeps the load from fetching external resources named in the
                ' file.
                Dim documento As New XmlDocument With {.XmlResolver = Nothing}
                documento.Load(arquivo)
                Dim nodo = documento.SelectSingleNode("//pdv")
                ' Only a numeric first child is used: "<pdv><modelo>3</modelo></pdv>" gives Codigo
                ' 3. A missing file, a missing node or a non-numeric value leaves Codigo at its
                ' default.
                If nodo IsNot Nothing AndAlso nodo.HasChildNodes AndAlso IsNumeric(nodo.ChildNodes(0).InnerText) Then
                    configuracao.Codigo = CInt(nodo.ChildNodes(0).InnerText)
                End If
            End If
            Return configuracao
        End Function

    End Class

End Namespace
