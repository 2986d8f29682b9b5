Namespace nMivorio.Tools

    ''' <summary>Text, document and check-digit helpers shared by the modules (boletos, files, cadastros).</summary>
    Public NotInheritable Class Utilidades

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fits a value to a fixed-width field. Text (alinharAEsquerda and comEspacos) is padded
        ''' with spaces on the right; numbers are kept as digits only (a decimal value with its two
        ''' decimal places) and padded with zeros on the left. Longer values are cut to the width.
        ''' </summary>
        Public Shared Function Preencher(ByVal valor As Object, ByVal tamanho As Integer, ByVal alinharAEsquerda As Boolean, ByVal comEspacos As Boolean) As String
            Dim texto As String
            If valor Is Nothing OrElse IsDBNull(valor) Then
                texto = ""
            ElseIf TypeOf valor Is Decimal OrElse TypeOf valor Is Double OrElse TypeOf valor Is Single Then
                texto = CDec(valor).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
            Else
                texto = valor.ToString()
            End If
            If Not comEspacos Then texto = New String(texto.Where(Function(c) Char.IsDigit(c)).ToArray())
            Dim preenchimento = If(comEspacos, " "c, "0"c)
            If alinharAEsquerda Then
                texto = texto.PadRight(tamanho, preenchimento)
                Return texto.Substring(0, tamanho)
            End If
            texto = texto.PadLeft(tamanho, preenchimento)
            Return texto.Substring(texto.Length - tamanho)
        End Function

        Public Shared Function CompletarCadeiaAEsquerda(ByVal texto As String, ByVal caractere As Char, ByVal tamanho As Integer) As String
            Return If(texto, "").PadLeft(tamanho, caractere)
        End Function

        ''' <summary>Modulo 10 check digit (weights 2 and 1 from the right, digits of each product summed).</summary>
        Public Shared Function Mod10(ByVal valor As String) As String
            Dim soma As Integer = 0
            Dim peso As Integer = 2
            For i As Integer = valor.Length - 1 To 0 Step -1
                Dim produto = Integer.Parse(valor(i).ToString()) * peso
                soma += (produto \ 10) + (produto Mod 10)
                peso = If(peso = 2, 1, 2)
            Next
            Return ((10 - (soma Mod 10)) Mod 10).ToString()
        End Function

        ''' <summary>Modulo 11 check digit of the barcode (weights 2 to 9 from the right; 0, 10 and 11 give 1).</summary>
        Public Shared Function Mod11(ByVal valor As String) As String
            Dim soma As Integer = 0
            Dim peso As Integer = 2
            For i As Integer = valor.Length - 1 To 0 Step -1
                soma += Integer.Parse(valor(i).ToString()) * peso
                peso = If(peso = 9, 2, peso + 1)
            Next
            Dim dv = 11 - (soma Mod 11)
            If dv = 0 OrElse dv = 10 OrElse dv = 11 Then dv = 1
            Return dv.ToString()
        End Function

        ''' <summary>
        ''' Days from 07/10/1997 to the due date, as printed in the barcode; past 9999 the count
        ''' starts again at 1000.
        ''' </summary>
        Public Shared Function FatorVencimento(ByVal vencimento As Date) As Integer
            Dim fator = CInt((vencimento.Date - New Date(1997, 10, 7)).TotalDays)
            If fator > 9999 Then fator = ((fator - 10000) Mod 9000) + 1000
            Return fator
        End Function

        ''' <summary>The CPF/CNPJ without its mask (dots, dashes, slashes, spaces); other text stays as typed.</summary>
        Public Shared Function FormatarCpfCnpj(ByVal documento As String) As String
            If documento Is Nothing Then Return ""
            Return documento.Replace(".", "").Replace("-", "").Replace("/", "").Replace(" ", "").Trim()
        End Function

        Public Shared Function ObterNomeArquivo(ByVal caminho As String) As String
            Return IO.Path.GetFileName(caminho)
        End Function

        ''' <summary>True when the code is a GTIN-8, 12, 13 or 14 with a valid check digit.</summary>
        Public Shared Function ValidaGTIN(ByVal codigo As String) As Boolean
            If String.IsNullOrEmpty(codigo) Then Return False
            codigo = codigo.Trim()
            If Not {8, 12, 13, 14}.Contains(codigo.Length) OrElse Not codigo.All(Function(c) Char.IsDigit(c)) Then Return False
            Dim soma As Integer = 0
            Dim corpo = codigo.Substring(0, codigo.Length - 1)
            For i As Integer = 0 To corpo.Length - 1
                Dim digito = Integer.Parse(corpo(corpo.Length - 1 - i).ToString())
                soma += If(i Mod 2 = 0, digito * 3, digito)
            Next
            Return (10 - (soma Mod 10)) Mod 10 = Integer.Parse(codigo(codigo.Length - 1).ToString())
        End Function

    End Class

End Namespace

Namespace Mivorio.Tools

    Public NotInheritable Class Funcoes

        Private Sub New()
        End Sub

        ''' <summary>True when the value is one of the listed ones.</summary>
        Public Shared Function Contains(Of T)(ByVal valor As T, ByVal lista() As T) As Boolean
            Return lista IsNot Nothing AndAlso Array.IndexOf(lista, valor) >= 0
        End Function

    End Class

End Namespace
