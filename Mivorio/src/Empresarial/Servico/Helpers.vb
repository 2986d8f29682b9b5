Imports System.Globalization
Imports System.Text

Namespace Mivorio.Empresarial.Servico

    ''' <summary>Text helpers of the services.</summary>
    Public NotInheritable Class Helpers

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The text with accented letters turned into plain ones (ç into c) and symbols other than
        ''' . , and - turned into spaces, as another system's registration fields take it.
        ''' </summary>
        Public Shared Function removeCaracteresEspeciais(ByVal texto As String) As String
            If String.IsNullOrEmpty(texto) Then Return texto
            Dim resultado As New StringBuilder(texto.Length)
            For Each c In texto.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) = UnicodeCategory.NonSpacingMark Then Continue For
                resultado.Append(If(Char.IsLetterOrDigit(c) OrElse Char.IsWhiteSpace(c) OrElse ".,-".IndexOf(c) >= 0, c, " "c))
            Next
            Return resultado.ToString().Normalize(NormalizationForm.FormC)
        End Function

    End Class

End Namespace
