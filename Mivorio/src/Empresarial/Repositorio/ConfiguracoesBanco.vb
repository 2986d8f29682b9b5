Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Configuracoes

Namespace Mivorio.Empresarial.Repositorio.ConfiguracoesBanco

    ''' <summary>Settings of the database server and of this program's session on it.</summary>
    Public Class ConfiguracaoBancoRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        ''' <summary>Whether the server has full-text search installed.</summary>
        Public Function BuscarConfiguracaoTextoExtensoBancoDados() As Boolean
            Return Repositorio.BuscarPorQuery(Of Boolean)("SELECT FULLTEXTSERVICEPROPERTY('IsFullTextInstalled')")
        End Function

        ''' <summary>The seconds the program waits for the application server (TBL_CONFIGURACOES_SERVER_APP).</summary>
        Public Function BuscarSegundosServidor() As String
            Return Repositorio.BuscarPorQuery(Of String)("SELECT NR_SEGUNDOS FROM DBO.TBL_CONFIGURACOES_SERVER_APP")
        End Function

        ''' <summary>The session's date format ("dmy", "mdy"…), from DBCC USEROPTIONS.</summary>
        Public Function BuscarBancoConfiguracaoFormatoData() As String
            For Each opcao As IDictionary(Of String, Object) In Repositorio.BuscarTodosPorQuery(Of Object)("dbcc useroptions")
                Dim nome = opcao.FirstOrDefault(Function(c) String.Equals(c.Key, "Set Option", StringComparison.OrdinalIgnoreCase)).Value
                If String.Equals(CStr(nome), "dateformat", StringComparison.OrdinalIgnoreCase) Then
                    Return CStr(opcao.First(Function(c) String.Equals(c.Key, "Value", StringComparison.OrdinalIgnoreCase)).Value)
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' This program's newest server process that the filter (a WHERE … ORDER BY clause over
        ''' SYSPROCESSES) selects; its login time is in the server's date format.
        ''' </summary>
        Public Function BuscarInformacoesInstanciaConexaoBancoDados(ByVal formatoData As String, ByVal filtro As String) As InformacoesInstanciaConexao
            Dim sql = "SELECT spid AS Spid, " & If(formatoData = "dmy", "CONVERT(CHAR(24), login_time, 13)", "login_time") &
                      " AS LoginTime FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES D ON P.DBID = D.DBID " & filtro
            Return If(Repositorio.BuscarPorQuery(Of InformacoesInstanciaConexao)(sql), New InformacoesInstanciaConexao())
        End Function

    End Class

End Namespace
