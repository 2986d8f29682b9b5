' Strips a CPF/CNPJ down to its digits, checks a CNPJ's two check digits by weighted sums modulo
' 11, and removes accents by Unicode decomposition. CnpjValido builds on the stripping function.
Imports System.Globalization
Imports System.Text

Namespace Mivorio.Empresarial.Utilitarios

    ''' <summary>Text helpers for documents and names.</summary>
    Public NotInheritable Class UtilitarioTexto

        Private Sub New()
        End Sub

        ''' <summary>Whether the CNPJ (with or without punctuation) has valid check digits.</summary>
        Public Shared Function CnpjValido(ByVal cnpj As String) As Boolean
            Dim digitos = RemoverFormatacaoCnpjCpf(cnpj)
            ' A single repeated digit is rejected up front; fourteen zeros would otherwise pass,
            ' since every sum is 0.
            If digitos.Length <> 14 OrElse digitos.Distinct().Count() = 1 Then Return False
            Dim calcular = Function(quantidade As Integer) As Integer
                               ' Twelve weights are used for the first check digit and thirteen
                               ' for the second, which takes the first check digit in.
                               Dim pesos = If(quantidade = 12, {5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, {6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2})
                               Dim soma = 0
                               For i As Integer = 0 To quantidade - 1
                                   soma += (AscW(digitos(i)) - AscW("0"c)) * pesos(i)
                               Next
                               Dim resto = soma Mod 11
                               ' Remainder 0 or 1 gives 0; remainder 3 gives 8.
                               Return If(resto < 2, 0, 11 - resto)
                           End Function
            Return calcular(12) = AscW(digitos(12)) - AscW("0"c) AndAlso calcular(13) = AscW(digitos(13)) - AscW("0"c)
        End Function

        ''' <summary>The CPF/CNPJ with its digits only ("12.345.678/0001-95" gives "12345678000195").</summary>
        Public Shared Function RemoverFormatacaoCnpjCpf(ByVal documento As String) As String
            ' A null text gives an empty string, which CnpjValido rejects by its length.
            Return New String(If(documento, "").Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

        ''' <summary>The text without accents ("Ação" gives "Acao").</summary>
        Public Shared Function RemoverAcentos(ByVal texto As String) As String
            If String.IsNullOrEmpty(texto) Then Return texto
            Dim resultado As New StringBuilder
            ' FormD splits "ã" into "a" and a combining tilde; dropping the mark and recomposing
            ' with FormC leaves "a".
            For Each c In texto.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then resultado.Append(c)
            Next
            Return resultado.ToString().Normalize(NormalizationForm.FormC)
        End Function

    End Class

End Namespace
