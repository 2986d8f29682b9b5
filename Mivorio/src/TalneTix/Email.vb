' Sends an e-mail through an SMTP account and describes its result in a ServicoResposta instead of
' throwing. EnviarEmailAsync checks the required fields, builds the MailMessage and sends it with
' SmtpClient. Along the way it uses CopiasEmail to split and filter the recipient list. Every
' failure, from a missing field to an invalid address, a missing attachment or an SMTP error, ends
' up as an error message in the response. EnviarEmailDto and AnexoDto carry the message and the
' account. The interface is what the TalneTix IoC binds to this class when no binding exists yet.
Imports System.Net
Imports System.Net.Mail
Imports System.Threading.Tasks
Imports TalneTix.Negocios.Dtos
Imports TalneTix.Negocios.Interfaces

Namespace TalneTix.Negocios

    ''' <summary>The outcome of a service call that returns no data: success, or the errors that stopped it.</summary>
    Public Class ServicoResposta
        Inherits Global.Mivorio.Empresarial.Negocios.Dtos.ServicoResposta(Of Object)

        ''' <summary>
        ''' Wraps the text in a ServicoErro and appends it to the inherited Erros list.
        ''' </summary>
        Public Sub AdicionarErro(ByVal mensagem As String)
            Erros.Add(New Global.Mivorio.Empresarial.Negocios.Dtos.ServicoErro With {.MensagemErro = mensagem})
        End Sub
    End Class

    ''' <summary>Sends e-mail through the SMTP server the message names (host, port, SSL, login).</summary>
    Public Class EnvioEmailServico
        Implements IEnvioEmailServico

        Public Async Function EnviarEmailAsync(ByVal email As EnviarEmailDto) As Task(Of ServicoResposta) Implements IEnvioEmailServico.EnviarEmailAsync
            Dim resposta As New ServicoResposta
            ' All three checks run before the return below, so the caller gets every missing field
            ' at once.
            If String.IsNullOrWhiteSpace(email.Host) Then resposta.AdicionarErro("Servidor SMTP não informado.")
            If String.IsNullOrWhiteSpace(email.Remetente) Then resposta.AdicionarErro("Remetente não informado.")
            If String.IsNullOrWhiteSpace(email.Destinatario) Then resposta.AdicionarErro("Destinatário não informado.")
            If Not resposta.IsSucesso Then Return resposta
            Try
                Using mensagem As New MailMessage()
                    ' A Nothing display name becomes empty; an invalid sender makes MailAddress
                    ' throw, and the Catch turns that into an error.
                    mensagem.From = New MailAddress(email.Remetente, If(email.NomeRemetente, ""))
                    ' Invalid recipients are silently dropped here; if none is left, the send
                    ' throws and the Catch reports it.
                    For Each endereco In CopiasEmail(email.Destinatario, True)
                        mensagem.To.Add(endereco)
                    Next
                    ' Hidden copies are not filtered, so a malformed one throws in Add and is
                    ' reported through the Catch.
                    For Each endereco In If(email.CopiasOcultas, New List(Of String))
                        mensagem.Bcc.Add(endereco)
                    Next
                    mensagem.Subject = email.Assunto
                    mensagem.Body = email.Corpo
                    mensagem.IsBodyHtml = True
                    For Each anexo In If(email.Anexos, New List(Of AnexoDto))
                        ' The file is opened by its path, so a missing file throws and is
                        ' reported; disposing the message also disposes its attachments.
                        mensagem.Attachments.Add(New Attachment(anexo.Caminho))
                    Next
                    Using cliente As New SmtpClient(email.Host, email.Porta)
                        cliente.EnableSsl = email.UsaSsl
                        ' A blank login falls back to the sender address.
                        Dim usuario = If(String.IsNullOrWhiteSpace(email.UsuarioSMTP), email.Remetente, email.UsuarioSMTP)
                        cliente.Credentials = New NetworkCredential(usuario, email.Senha)
                        Await cliente.SendMailAsync(mensagem).ConfigureAwait(False)
                    End Using
                End Using
            Catch ex As Exception
                ' SMTP failures often keep the detail in the inner exception, so both messages are
                ' joined with a space.
                resposta.AdicionarErro(If(ex.InnerException Is Nothing, ex.Message, ex.Message & " " & ex.InnerException.Message))
            End Try
            Return resposta
        End Function

        ''' <summary>
        ''' The addresses of a list separated by ";" or ",", blanks dropped; with
        ''' somenteValidos, those that are not e-mail addresses are dropped too.
        ''' </summary>
        Public Function CopiasEmail(ByVal enderecos As String, ByVal somenteValidos As Boolean) As List(Of String) Implements IEnvioEmailServico.CopiasEmail
            Dim lista = If(enderecos, "").Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(e) e.Trim()).Where(Function(e) e <> "").ToList()
            If somenteValidos Then lista = lista.Where(AddressOf EnderecoValido).ToList()
            Return lista
        End Function

        Private Shared Function EnderecoValido(ByVal endereco As String) As Boolean
            Try
                Return New MailAddress(endereco).Address = endereco
            Catch ex As FormatException
                Return False
            End Try
        End Function

    End Class

End Namespace

Namespace TalneTix.Negocios.Dtos

    ''' <summary>An e-mail to send and the SMTP account that sends it.</summary>
    Public Class EnviarEmailDto
        Public Property Assunto As String
        Public Property Corpo As String
        Public Property Destinatario As String
        Public Property Remetente As String
        Public Property NomeRemetente As String
        Public Property Host As String
        Public Property Porta As Integer
        Public Property UsaSsl As Boolean
        Public Property UsuarioSMTP As String
        Public Property Senha As String
        ''' <summary>
        ''' Nothing is accepted here and treated as no attachments.
        ''' </summary>
        Public Property Anexos As List(Of AnexoDto)
        ''' <summary>
        ''' Nothing means no hidden copies; the entries are added as given, without the validity
        ''' filter.
        ''' </summary>
        Public Property CopiasOcultas As List(Of String)
    End Class

    ''' <summary>A file attached to an e-mail.</summary>
    Public Class AnexoDto
        Public ReadOnly Property Caminho As String

        Public Sub New(ByVal caminho As String)
            Me.Caminho = caminho
        End Sub
    End Class

End Namespace

Namespace TalneTix.Negocios.Interfaces

    Public Interface IEnvioEmailServico
        Function EnviarEmailAsync(ByVal email As EnviarEmailDto) As Task(Of TalneTix.Negocios.ServicoResposta)
        Function CopiasEmail(ByVal enderecos As String, ByVal somenteValidos As Boolean) As List(Of String)
    End Interface

End Namespace
