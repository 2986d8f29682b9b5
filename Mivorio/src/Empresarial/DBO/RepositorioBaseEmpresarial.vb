Imports System.Configuration
Imports System.Data.Common
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Bibliotecas.Criptografias

Namespace Mivorio.Empresarial.DBO

    ''' <summary>
    ''' The shared repository of the program. It connects with the "Empresarial" connection string
    ''' that the login saves in the application's config file (its password ciphered by
    ''' CriptografiaServico), and reconnects when the login saves another one.
    ''' </summary>
    Public Class RepositorioBaseEmpresarial
        Inherits RepositorioBaseAdodb

        Private Shared _instancia As RepositorioBaseEmpresarial
        Private Shared ReadOnly _trava As New Object

        Private ReadOnly _stringConexao As String
        Private ReadOnly _conexao As New ADODB.Connection

        Private Sub New(ByVal stringConexao As String)
            _stringConexao = stringConexao
            _conexao.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            _conexao.ConnectionString = ConverterStringConexao(stringConexao)
        End Sub

        Public Overrides ReadOnly Property Conexao As ADODB.Connection
            Get
                Return _conexao
            End Get
        End Property

        Public Shared ReadOnly Property ObterInstancia As RepositorioBaseEmpresarial
            Get
                SyncLock _trava
                    ' Read from the file itself: the login saves the string there while the program runs.
                    Dim configuracao = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).ConnectionStrings.ConnectionStrings("Empresarial")
                    If configuracao Is Nothing Then
                        Throw New ConfigurationErrorsException("A conexão ""Empresarial"" não foi configurada: faça o login no sistema.")
                    End If
                    If _instancia Is Nothing OrElse _instancia._stringConexao <> configuracao.ConnectionString Then
                        If _instancia IsNot Nothing AndAlso _instancia._conexao.State <> ADODB.ObjectStateEnum.adStateClosed Then _instancia._conexao.Close()
                        _instancia = New RepositorioBaseEmpresarial(configuracao.ConnectionString)
                    End If
                    Return _instancia
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Turns the saved "Server=…;Database=…;User Id=…;Password=(ciphered)" string into the
        ''' program's ADO connection string.
        ''' </summary>
        Private Shared Function ConverterStringConexao(ByVal stringConexao As String) As String
            Dim construtor As New DbConnectionStringBuilder()
            construtor.ConnectionString = stringConexao
            Dim valor = Function(chave As String) If(construtor.ContainsKey(chave), construtor(chave).ToString(), "")
            Return String.Format("Provider=SQLOLEDB.1;Password={0};Persist Security Info=True;User ID={1};Initial Catalog={2};Data Source={3}",
                                 New CriptografiaServico().Decifra(valor("Password")), valor("User Id"), valor("Database"), valor("Server"))
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Bibliotecas.Utilitarios

    ''' <summary>
    ''' The program's shared repository (Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial) for the
    ''' screens that reach it through this namespace.
    ''' </summary>
    Public NotInheritable Class RepositorioBaseEmpresarial

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ObterInstancia As DBO.RepositorioBaseEmpresarial
            Get
                Return DBO.RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

    End Class

End Namespace
