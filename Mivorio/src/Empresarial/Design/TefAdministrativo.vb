Namespace Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF.Administrativo

    ''' <summary>The administrative TEF functions, by their TEF function code (110 is the administrative menu the PDV's F7 opens).</summary>
    Public Enum FuncaoTefAdministrativa
        MenuAdministrativo = 110
    End Enum

    ''' <summary>
    ''' The window of the PDV's "Administração TEF" menu, where the operator picks the
    ''' administrative TEF function for the transaction in progress (none outside a sale).
    ''' </summary>
    Public Class TefAdministrativoSelecionarFuncaoViewModel

        Public Sub New(ByVal transacao As TransacaoTefViewModel)
            Me.Transacao = transacao
        End Sub

        Public ReadOnly Property Transacao As TransacaoTefViewModel
        Public Property FuncaoSelecionada As FuncaoTefAdministrativa = FuncaoTefAdministrativa.MenuAdministrativo

    End Class

End Namespace
