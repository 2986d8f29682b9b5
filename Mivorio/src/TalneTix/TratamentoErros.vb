Imports TalneTix.Negocios.Servicos.Interfaces

Namespace TalneTix.Negocios.Servicos.Interfaces

    ''' <summary>Turns an error of the tax system's database into the message shown to the user.</summary>
    Public Interface ITratadorErroTributarioServico
        Function TratarErro(ByVal mensagem As String) As String
    End Interface

End Namespace

Namespace TalneTix.Negocios.Servicos

    ''' <summary>
    ''' Explains the errors the tax system's (Firebird) database raises while an integration
    ''' writes to it: key and reference violations, locks, values too long or invalid.
    ''' </summary>
    Public Class TratadorErroTributarioServico
        Implements ITratadorErroTributarioServico

        Private Shared ReadOnly Explicacoes As (Trecho As String, Texto As String)() = {
            ("violation of PRIMARY or UNIQUE KEY", "O registro já existe no Tributário."),
            ("violation of FOREIGN KEY", "O registro depende de um cadastro que não existe no Tributário (empresa, pessoa, produto, CFOP ou conta)."),
            ("lock conflict", "O registro está sendo alterado por outro usuário no Tributário. Tente novamente."),
            ("deadlock", "O registro está sendo alterado por outro usuário no Tributário. Tente novamente."),
            ("string truncation", "Um valor é maior do que o campo do Tributário permite."),
            ("numeric overflow", "Um valor numérico é maior do que o campo do Tributário permite."),
            ("validation error for column", "Um campo obrigatório não foi informado ou tem valor inválido para o Tributário."),
            ("conversion error", "Um valor não está no formato que o Tributário espera.")}

        Public Function TratarErro(ByVal mensagem As String) As String Implements ITratadorErroTributarioServico.TratarErro
            If String.IsNullOrEmpty(mensagem) Then Return ""
            For Each explicacao In Explicacoes
                If mensagem.IndexOf(explicacao.Trecho, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return explicacao.Texto & " (" & mensagem.Trim() & ")"
                End If
            Next
            Return mensagem.Trim()
        End Function

    End Class

End Namespace

Namespace TalneTix.Negocios.TratamentoErros

    ''' <summary>
    ''' The message of an integration error as the program explains it, with the tax system's
    ''' explanation of its database errors.
    ''' </summary>
    Public Class TrataMensagensErroServico
        Inherits Global.Mivorio.Empresarial.Negocios.TratamentoErros.TrataMensagensErroServico

        Private ReadOnly _tratador As ITratadorErroTributarioServico

        Public Sub New(ByVal tratador As ITratadorErroTributarioServico)
            _tratador = tratador
        End Sub

        Public Shadows Function TratarMensagens(ByVal ex As Exception) As String
            Dim mensagem = MyBase.TratarMensagens(ex)
            Return If(_tratador Is Nothing, mensagem, _tratador.TratarErro(mensagem))
        End Function

    End Class

End Namespace
