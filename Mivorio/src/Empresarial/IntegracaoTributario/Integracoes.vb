Imports System.Globalization
Imports System.IO
Imports Mivorio.Empresarial.Repositorio

Namespace Mivorio.Empresarial.IntegracaoTributario

    ''' <summary>
    ''' The integration log of the day (Logs\logIntegracaodd_MM_yyyy.txt beside the program), the file the
    ''' integration screen points the user to when a run had inconsistencies.
    ''' </summary>
    Public NotInheritable Class Log

        Private Sub New()
        End Sub

        Public Shared Function CaminhoLog() As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "logIntegracao" & DateTime.Now.ToShortDateString.Replace("/", "_") & ".txt")
        End Function

        Public Shared Sub GravarLog(ByVal mensagem As String)
            Dim caminho = CaminhoLog()
            Directory.CreateDirectory(Path.GetDirectoryName(caminho))
            File.AppendAllText(caminho, String.Format("{0:dd/MM/yyyy HH:mm:ss} {1}{2}", DateTime.Now, mensagem, Environment.NewLine))
        End Sub

    End Class

    ''' <summary>What one integration run did: how many records it found and how many it integrated.</summary>
    Public Class ResultadoIntegracao
        Public Property TotalAIntegrar As Integer
        Public Property TotalSucesso As Integer

        ''' <summary>True when the run started and every record it found was integrated.</summary>
        Public Property SucessoTotal As Boolean
    End Class

    ''' <summary>
    ''' The run of an integration with the tax bookkeeping database of a company and branch over a
    ''' period: it checks the period and the registered connection (TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO),
    ''' opens it, integrates the records its kind reads, one by one, and writes what fails to the day's
    ''' log (Log).
    ''' </summary>
    Public MustInherit Class IntegracaoTributarioBase

        Protected ReadOnly CodigoEmpresa As Integer
        Protected ReadOnly CodigoFilial As Integer
        Protected ReadOnly CodigoUsuario As Integer
        Protected ReadOnly Origem As String
        Private ReadOnly _conexao As String

        ''' <summary>The tax bookkeeping database, open while the run lasts.</summary>
        Protected RepositorioTributario As Global.Mivorio.Empresarial.Repositorio.RepositorioBase

        Protected Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal conexao As String)
            Integer.TryParse(empresa, CodigoEmpresa)
            Integer.TryParse(filial, CodigoFilial)
            CodigoUsuario = If(IsNumeric(usuario), CInt(usuario), 0)
            Me.Origem = origem
            _conexao = conexao
        End Sub

        Protected Sub GravarLog(ByVal mensagem As String)
            Log.GravarLog(String.Format("{0} - {1}", [GetType]().Name, mensagem))
        End Sub

        ''' <summary>
        ''' Integrates the records of the period (dates as the screen holds them, dd/MM/yyyy). A bad
        ''' period, a company or branch that is not a number, or a connection that is not registered
        ''' stops the run before anything is read: the result then says it failed, and the log why.
        ''' </summary>
        Public Function ExecutarIntegracaoCompleta(ByVal dataInicial As String, ByVal dataFinal As String) As ResultadoIntegracao
            Dim resultado As New ResultadoIntegracao()
            Dim inicio, fim As Date
            Dim culturaBr As New CultureInfo("pt-BR")
            If Not Date.TryParse(dataInicial, culturaBr, DateTimeStyles.None, inicio) OrElse Not Date.TryParse(dataFinal, culturaBr, DateTimeStyles.None, fim) OrElse fim < inicio Then
                GravarLog(String.Format("Período inválido: {0} a {1}.", dataInicial, dataFinal))
                Return resultado
            End If
            If CodigoEmpresa <= 0 OrElse CodigoFilial <= 0 Then
                GravarLog("Empresa e filial são obrigatórias.")
                Return resultado
            End If
            Dim codigoConexao As Integer
            Dim conexao As GerenciadorFirebirdPostgreSql = Nothing
            If Integer.TryParse(_conexao, codigoConexao) Then conexao = New UtilitariosBusca(CodigoEmpresa, CodigoFilial).BuscarConexaoBancoFireBird(codigoConexao)
            If conexao Is Nothing Then
                GravarLog(String.Format("Conexão com o banco de dados tributário não cadastrada: '{0}'.", _conexao))
                Return resultado
            End If

            Try
                RepositorioTributario = New Global.Mivorio.Empresarial.Repositorio.RepositorioBase(conexao.RetornarStringConexao(), conexao.ObterTipoBanco())
                Dim registros = BuscarRegistros(inicio, fim)
                resultado.TotalAIntegrar = registros.Count
                For Each registro In registros
                    Try
                        IntegrarRegistro(registro)
                        resultado.TotalSucesso += 1
                    Catch ex As Exception
                        GravarLog(String.Format("{0}: {1}", DescreverRegistro(registro), ex.Message))
                    End Try
                Next
                resultado.SucessoTotal = resultado.TotalSucesso = resultado.TotalAIntegrar
            Catch ex As Exception
                GravarLog(ex.Message)
            End Try
            Return resultado
        End Function

        ''' <summary>The records of the period this kind of integration takes.</summary>
        Protected MustOverride Function BuscarRegistros(ByVal dataInicial As Date, ByVal dataFinal As Date) As IList(Of Object)

        Protected MustOverride Sub IntegrarRegistro(ByVal registro As Object)

        Protected Overridable Function DescreverRegistro(ByVal registro As Object) As String
            Return Convert.ToString(registro)
        End Function

    End Class

    ''' <summary>
    ''' Payables or receivables kept by hand in the tax bookkeeping (TipoIntegracao) brought into the
    ''' program. No caller names the tax database's table of them, so the run reads none: it checks
    ''' the period and the connection and reports what it found.
    ''' </summary>
    Public Class IntegracaoDuplicatas
        Inherits IntegracaoTributarioBase

        Protected ReadOnly Tipo As TipoIntegracao

        Public Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal tipo As TipoIntegracao, ByVal conexao As String)
            MyBase.New(empresa, filial, usuario, origem, conexao)
            Me.Tipo = tipo
        End Sub

        Protected Overrides Function BuscarRegistros(ByVal dataInicial As Date, ByVal dataFinal As Date) As IList(Of Object)
            Return New List(Of Object)()
        End Function

        Protected Overrides Sub IntegrarRegistro(ByVal registro As Object)
        End Sub

    End Class

    ''' <summary>The grouped payables or receivables of the tax bookkeeping; see IntegracaoDuplicatas.</summary>
    Public Class IntegracaoDuplicatasAgrupadas
        Inherits IntegracaoDuplicatas

        Public Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal tipo As TipoIntegracao, ByVal conexao As String)
            MyBase.New(empresa, filial, usuario, origem, tipo, conexao)
        End Sub

    End Class

    ''' <summary>
    ''' Settlements of duplicates made by hand (OrigemDuplicata) sent to the tax bookkeeping. No caller
    ''' names the tables on either side, so the run reads none: it checks the period and the connection.
    ''' </summary>
    Public Class IntegracaoDuplicatasBaixa
        Inherits IntegracaoTributarioBase

        Protected ReadOnly OrigemDuplicata As OrigemDuplicata

        Public Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal origemDuplicata As OrigemDuplicata, ByVal conexao As String)
            MyBase.New(empresa, filial, usuario, origem, conexao)
            Me.OrigemDuplicata = origemDuplicata
        End Sub

        Protected Overrides Function BuscarRegistros(ByVal dataInicial As Date, ByVal dataFinal As Date) As IList(Of Object)
            Return New List(Of Object)()
        End Function

        Protected Overrides Sub IntegrarRegistro(ByVal registro As Object)
        End Sub

    End Class

    ''' <summary>Taxes to pay of the tax bookkeeping brought into the program; see IntegracaoDuplicatas.</summary>
    Public Class IntegracaoTributosDebitos
        Inherits IntegracaoTributarioBase

        Public Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal conexao As String)
            MyBase.New(empresa, filial, usuario, origem, conexao)
        End Sub

        Protected Overrides Function BuscarRegistros(ByVal dataInicial As Date, ByVal dataFinal As Date) As IList(Of Object)
            Return New List(Of Object)()
        End Function

        Protected Overrides Sub IntegrarRegistro(ByVal registro As Object)
        End Sub

    End Class

    ''' <summary>Tax credits to use of the tax bookkeeping brought into the program; see IntegracaoDuplicatas.</summary>
    Public Class IntegracaoTributosCreditos
        Inherits IntegracaoTributosDebitos

        Public Sub New(ByVal empresa As String, ByVal filial As String, ByVal usuario As Object, ByVal origem As String, ByVal conexao As String)
            MyBase.New(empresa, filial, usuario, origem, conexao)
        End Sub

    End Class

End Namespace
