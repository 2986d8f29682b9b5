' Builds one Ninject kernel per process on the first read of Kernel and binds the data context,
' the certificate centre service and the SIGA integration service to it. TrataMensagensErroServico
' turns exceptions into user messages: it unwraps wrapper exceptions and matches the innermost
' message against timeout, deadlock and foreign-key texts.
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities.CentralCertificados
Imports Ninject

Namespace Mivorio.Empresarial.Negocios

    ''' <summary>The services' container: the data context, the certificate centre and the SIGA integration.</summary>
    Public NotInheritable Class IoC

        ''' <summary>
        ''' Lazy's default mode builds the kernel only once, even when several threads read Kernel
        ''' first.
        ''' </summary>
        Private Shared ReadOnly _kernel As New Lazy(Of IKernel)(AddressOf CriarKernel)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Kernel As IKernel
            Get
                Return _kernel.Value
            End Get
        End Property

        Private Shared Function CriarKernel() As IKernel
            Dim k As New StandardKernel()
            ' No scope is set, so each resolution gets a new BancoContexto.
            k.Bind(Of BancoContexto)().ToMethod(Function(c) New BancoContexto())
            k.Bind(Of ICentralCertificadosServico)().To(Of CentralCertificadosServico)()
            k.Bind(Of Servicos.Interfaces.IIntegracaoSigaServico)().To(Of Servicos.IntegracaoSigaServico)()
            Return k
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.TratamentoErros

    ''' <summary>Turns an exception into the message shown to the user.</summary>
    Public Class TrataMensagensErroServico

        Public Function TratarMensagens(ByVal ex As Exception) As String
            Dim erro = ex
            ' Unwraps nested wrappers, such as an AggregateException around a
            ' TargetInvocationException around the real error, and stops where InnerException is
            ' Nothing.
            Do While TypeOf erro Is AggregateException OrElse TypeOf erro Is Reflection.TargetInvocationException
                If erro.InnerException Is Nothing Then Exit Do
                erro = erro.InnerException
            Loop
            ' The checks run in order, so a message with both "timeout" and "deadlock" gets the
            ' timeout text; each answer keeps the original message on a new line.
            If TypeOf erro Is TimeoutException OrElse erro.Message.IndexOf("timeout", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Return "O servidor de banco de dados não respondeu a tempo. Tente novamente." & vbNewLine & erro.Message
            End If
            If erro.Message.IndexOf("deadlock", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Return "O registro está sendo usado por outro usuário. Tente novamente." & vbNewLine & erro.Message
            End If
            If erro.Message.IndexOf("foreign key", StringComparison.OrdinalIgnoreCase) >= 0 OrElse erro.Message.IndexOf("REFERENCE constraint", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Return "O registro está vinculado a outros lançamentos e não pode ser alterado ou excluído." & vbNewLine & erro.Message
            End If
            Return erro.Message
        End Function

    End Class

End Namespace
