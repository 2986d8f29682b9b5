' Checks a state registration number against its state's check-digit rules and answers true or
' false. The public extension cleans the text and routes by state code. Most states go through Dv,
' which sums the digits before a check position against a weight array and compares the digit
' there with a rule applied to that sum. Soma and Digito do the arithmetic, Pesos builds
' descending weights, and Onze and Resto01 are the two shared rules. States with number ranges,
' inserted digits or reordered checks get their own Validar function. Where there are two check
' digits, one digit's sum takes the other in.
Imports System.Runtime.CompilerServices

Namespace Mivorio.Empresarial.Utilitarios.Extensions

    ''' <summary>
    ''' Validates a state registration (Inscrição Estadual) by the check-digit rules of its state
    ''' (the SINTEGRA rules). The text may hold dots, slashes and hyphens; "ISENTO" is valid.
    ''' </summary>
    Public Module InscricaoEstadualExtensions

        <Extension>
        Public Function EhInscricaoEstadualValida(ByVal inscricao As String, ByVal uf As String) As Boolean
            ' A missing text or state is never valid.
            If inscricao Is Nothing OrElse uf Is Nothing Then Return False
            ' "ISENTO" is tested before punctuation is stripped, so only surrounding spaces and
            ' case may differ.
            If inscricao.Trim().ToUpperInvariant() = "ISENTO" Then Return True
            ' Letters are kept with the digits so that the SP producer's leading P survives; dots,
            ' slashes, hyphens and spaces are dropped.
            Dim ie = New String(inscricao.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray()).ToUpperInvariant()
            If ie = "" Then Return False
            uf = uf.Trim().ToUpperInvariant()
            ' The producer form is routed here, before the all-digits test, which its P would
            ' fail.
            If uf = "SP" AndAlso ie.StartsWith("P") Then Return ValidarSpProdutor(ie)
            ' From here on every character is a digit, which Digito relies on.
            If Not ie.All(Function(c) Char.IsDigit(c)) Then Return False

            Select Case uf
                ' The check at 11 comes from the 11 digits before it, then the check at 12 from
                ' all 12 digits before it, the first check included.
                Case "AC" : Return ie.Length = 13 AndAlso ie.StartsWith("01") AndAlso Dv(ie, 11, {4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Onze) AndAlso Dv(ie, 12, {5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Onze)
                Case "DF" : Return ie.Length = 13 AndAlso ie.StartsWith("07") AndAlso Dv(ie, 11, {4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Onze) AndAlso Dv(ie, 12, {5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Onze)
                ' The sum times 10, modulo 11, with 10 turned into 0.
                Case "AL" : Return ie.Length = 9 AndAlso ie.StartsWith("24") AndAlso Dv(ie, 8, Pesos(9, 8), Function(s) If((s * 10) Mod 11 = 10, 0, (s * 10) Mod 11))
                Case "AP" : Return ValidarAp(ie)
                ' Sums under 11 give 11 minus the sum; larger sums fall to the remainder rule.
                Case "AM" : Return ie.Length = 9 AndAlso Dv(ie, 8, Pesos(9, 8), Function(s) If(s < 11, 11 - s, Resto01(s)))
                Case "BA" : Return ValidarBa(ie)
                Case "CE", "PB", "PI", "SE" : Return ie.Length = 9 AndAlso Dv(ie, 8, Pesos(9, 8), AddressOf Onze)
                ' The prefix tests apply only to PA and MA; ES and SC take any nine digits.
                Case "ES", "PA", "SC", "MA" : Return ie.Length = 9 AndAlso (uf <> "PA" OrElse ie.StartsWith("15")) AndAlso (uf <> "MA" OrElse ie.StartsWith("12")) AndAlso Dv(ie, 8, Pesos(9, 8), AddressOf Resto01)
                Case "GO" : Return ValidarGo(ie)
                ' Shorter numbers are padded with leading zeros to 11, so the ten weights always
                ' sit on the ten digits before the last.
                Case "MT" : Return ie.Length <= 11 AndAlso Dv(ie.PadLeft(11, "0"c), 10, {3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Resto01)
                ' Remainder 0, or remainder 1 (which would give 10), gives 0.
                Case "MS" : Return ie.Length = 9 AndAlso (ie.StartsWith("28") OrElse ie.StartsWith("50")) AndAlso Dv(ie, 8, Pesos(9, 8), Function(s) If(s Mod 11 = 0 OrElse 11 - s Mod 11 > 9, 0, 11 - s Mod 11))
                Case "MG" : Return ValidarMg(ie)
                ' The check at 8 comes from the eight digits before it, and the check at 9 from
                ' the nine before it, the first check included.
                Case "PR" : Return ie.Length = 10 AndAlso Dv(ie, 8, {3, 2, 7, 6, 5, 4, 3, 2}, AddressOf Resto01) AndAlso Dv(ie, 9, {4, 3, 2, 7, 6, 5, 4, 3, 2}, AddressOf Resto01)
                Case "PE" : Return ValidarPe(ie)
                Case "RJ" : Return ie.Length = 8 AndAlso Dv(ie, 7, {2, 7, 6, 5, 4, 3, 2}, AddressOf Resto01)
                ' The check is the last digit; weights run from the length down to 2 over every
                ' digit before it (10..2 for ten digits).
                Case "RN" : Return (ie.Length = 9 OrElse ie.Length = 10) AndAlso ie.StartsWith("20") AndAlso Dv(ie, ie.Length - 1, Pesos(ie.Length, ie.Length - 1), Function(s) If((s * 10) Mod 11 = 10, 0, (s * 10) Mod 11))
                Case "RS" : Return ie.Length = 10 AndAlso Dv(ie, 9, {2, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Onze)
                Case "RO" : Return ValidarRo(ie)
                ' Weights rise from 1 here, and the check is the plain remainder of 9.
                Case "RR" : Return ie.Length = 9 AndAlso ie.StartsWith("24") AndAlso Dv(ie, 8, {1, 2, 3, 4, 5, 6, 7, 8}, Function(s) s Mod 9)
                ' The check at 8 uses uneven weights on the first eight digits; the check at 11
                ' uses the eleven digits before it. Each keeps the last digit of the remainder of
                ' 11, so remainder 10 gives 0.
                Case "SP" : Return ie.Length = 12 AndAlso Dv(ie, 8, {1, 3, 4, 5, 6, 7, 8, 10}, Function(s) (s Mod 11) Mod 10) AndAlso Dv(ie, 11, {3, 2, 10, 9, 8, 7, 6, 5, 4, 3, 2}, Function(s) (s Mod 11) Mod 10)
                Case "TO" : Return ValidarTo(ie)
                ' Any other state code is invalid.
                Case Else : Return False
            End Select
        End Function

        ''' <summary>Whether the digit at posicao equals the rule applied to the weighted sum of the digits before it.</summary>
        Private Function Dv(ByVal ie As String, ByVal posicao As Integer, ByVal pesos As Integer(), ByVal regra As Func(Of Integer, Integer)) As Boolean
            ' Summing starts at posicao minus the weight count, so the weights sit on the digits
            ' just before the check. Dv(ie, 8, Pesos(9, 8), ...) sums digits 0 to 7 with weights 9
            ' down to 2. The length test guards the index at posicao.
            Return ie.Length > posicao AndAlso Digito(ie, posicao) = regra(Soma(ie, posicao - pesos.Length, pesos))
        End Function

        Private Function Soma(ByVal ie As String, ByVal inicio As Integer, ByVal pesos As Integer()) As Integer
            Dim total As Integer = 0
            For i As Integer = 0 To pesos.Length - 1
                total += Digito(ie, inicio + i) * pesos(i)
            Next
            Return total
        End Function

        Private Function Digito(ByVal ie As String, ByVal posicao As Integer) As Integer
            ' The character's offset from "0", so "7" gives 7; this holds only for digit
            ' characters.
            Return AscW(ie(posicao)) - AscW("0"c)
        End Function

        ''' <summary>Weights from maior down to 2, quantidade of them (9..2 for 8 digits).</summary>
        Private Function Pesos(ByVal maior As Integer, ByVal quantidade As Integer) As Integer()
            ' Pesos(9, 8) gives 9, 8, 7, 6, 5, 4, 3, 2.
            Return Enumerable.Range(0, quantidade).Select(Function(i) maior - i).ToArray()
        End Function

        ''' <summary>11 minus the remainder of 11, 10 and 11 giving 0.</summary>
        Private Function Onze(ByVal soma As Integer) As Integer
            ' Mod binds before the subtraction. Sum 25 leaves 3 and gives 8; sum 22 leaves 0 and
            ' gives 11, which becomes 0 below.
            Dim d = 11 - soma Mod 11
            Return If(d >= 10, 0, d)
        End Function

        ''' <summary>Remainder 0 or 1 gives 0, else 11 minus the remainder.</summary>
        Private Function Resto01(ByVal soma As Integer) As Integer
            Dim r = soma Mod 11
            ' Sum 25 leaves 3 and gives 8; sum 23 leaves 1 and gives 0.
            Return If(r <= 1, 0, 11 - r)
        End Function

        Private Function ValidarAp(ByVal ie As String) As Boolean
            If ie.Length <> 9 OrElse Not ie.StartsWith("03") Then Return False
            Dim numero = CLng(ie.Substring(0, 8))
            Dim p As Integer = 0, d As Integer = 0
            ' Numbers outside both ranges keep p and d at 0.
            If numero >= 3000001 AndAlso numero <= 3017000 Then
                p = 5 : d = 0
            ElseIf numero >= 3017001 AndAlso numero <= 3019022 Then
                p = 9 : d = 1
            End If
            ' p is added to the weighted sum before the remainder is taken. A remainder of 0 makes
            ' resto 11, which takes d; a resto of 10 gives 0.
            Dim resto = 11 - (p + Soma(ie, 0, Pesos(9, 8))) Mod 11
            Dim dv = If(resto = 10, 0, If(resto = 11, d, resto))
            Return Digito(ie, 8) = dv
        End Function

        Private Function ValidarBa(ByVal ie As String) As Boolean
            If ie.Length <> 8 AndAlso ie.Length <> 9 Then Return False
            Dim base = ie.Length - 2
            ' The digit that picks the rule is the first of eight digits or the second of nine.
            Dim teste = Digito(ie, If(ie.Length = 8, 0, 1))
            Dim regra As Func(Of Integer, Integer)
            If {6, 7, 9}.Contains(teste) Then
                regra = AddressOf Resto01
            Else
                ' Sum 37 gives 3; sum 40 gives 0.
                regra = Function(s) If(s Mod 10 = 0, 0, 10 - s Mod 10)
            End If
            ' The second check digit is worked out first, on the base alone; the first then takes it in.
            Dim dv2 = regra(Soma(ie, 0, Pesos(base + 1, base)))
            If Digito(ie, base + 1) <> dv2 Then Return False
            ' Weights from base+2 down to 3 cover the base digits, and dv2 takes weight 2 as if it
            ' followed them.
            Dim soma1 = Soma(ie, 0, Pesos(base + 2, base)) + dv2 * 2
            Return Digito(ie, base) = regra(soma1)
        End Function

        Private Function ValidarGo(ByVal ie As String) As Boolean
            If ie.Length <> 9 OrElse Not {"10", "11", "15", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29"}.Contains(ie.Substring(0, 2)) Then Return False
            Dim numero = CLng(ie.Substring(0, 8))
            Dim r = Soma(ie, 0, Pesos(9, 8)) Mod 11
            ' This one number accepts a check digit of 0 or 1.
            If numero = 11094402 Then Return Digito(ie, 8) <= 1
            ' Remainder 0 gives 0. Remainder 1 gives 1 inside the range and 0 outside it. Any
            ' other remainder gives 11 minus the remainder.
            Dim dv = If(r = 0, 0, If(r = 1, If(numero >= 10103105 AndAlso numero <= 10119997, 1, 0), 11 - r))
            Return Digito(ie, 8) = dv
        End Function

        Private Function ValidarMg(ByVal ie As String) As Boolean
            If ie.Length <> 13 Then Return False
            ' First digit: a 0 goes in after the municipality code, the digits are weighted 1 and 2
            ' in turn, and the digits of the products are added up.
            Dim comZero = ie.Substring(0, 3) & "0" & ie.Substring(3, 8)
            Dim somaDigitos As Integer = 0
            For i As Integer = 0 To 11
                ' Even positions take weight 1 and odd positions weight 2; a product of 14 adds 1
                ' + 4 = 5.
                Dim produto = Digito(comZero, i) * If(i Mod 2 = 0, 1, 2)
                somaDigitos += produto \ 10 + produto Mod 10
            Next
            ' The distance up to the next multiple of 10: a digit sum of 23 gives 7.
            Dim dv1 = If(somaDigitos Mod 10 = 0, 0, 10 - somaDigitos Mod 10)
            If Digito(ie, 11) <> dv1 Then Return False
            ' The second check, at 12, sums all twelve digits before it, dv1 included.
            Return Dv(ie, 12, {3, 2, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2}, AddressOf Resto01)
        End Function

        Private Function ValidarPe(ByVal ie As String) As Boolean
            If ie.Length = 9 Then Return Dv(ie, 7, Pesos(8, 7), AddressOf Resto01) AndAlso Dv(ie, 8, Pesos(9, 8), AddressOf Resto01)
            ' When 11 minus the remainder exceeds 9, 10 is taken off, so remainder 0 gives 1 and
            ' remainder 1 gives 0.
            If ie.Length = 14 Then Return Dv(ie, 13, {5, 4, 3, 2, 1, 9, 8, 7, 6, 5, 4, 3, 2}, Function(s) If(11 - s Mod 11 > 9, 11 - s Mod 11 - 10, 11 - s Mod 11))
            Return False
        End Function

        Private Function ValidarRo(ByVal ie As String) As Boolean
            ' Remainder 0 gives 1, and remainder 1 gives 0.
            Dim regra As Func(Of Integer, Integer) = Function(s) If(11 - s Mod 11 >= 10, 11 - s Mod 11 - 10, 11 - s Mod 11)
            If ie.Length = 14 Then Return Dv(ie, 13, {6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}, regra)
            ' The old nine digits: the first three (the municipality) stay out of the sum.
            If ie.Length = 9 Then Return Dv(ie, 8, {6, 5, 4, 3, 2}, regra)
            Return False
        End Function

        Private Function ValidarSpProdutor(ByVal ie As String) As Boolean
            ' After the P is dropped, the check sits at 8 and only the first eight digits count.
            Dim digitos = ie.Substring(1)
            Return digitos.Length = 12 AndAlso digitos.All(Function(c) Char.IsDigit(c)) AndAlso Dv(digitos, 8, {1, 3, 4, 5, 6, 7, 8, 10}, Function(s) (s Mod 11) Mod 10)
        End Function

        Private Function ValidarTo(ByVal ie As String) As Boolean
            If ie.Length = 11 Then
                ' Digits 2 and 3 of the 11-digit form must be one of these; they are cut out to
                ' leave nine digits.
                If Not {"01", "02", "03", "99"}.Contains(ie.Substring(2, 2)) Then Return False
                ie = ie.Substring(0, 2) & ie.Substring(4)
            End If
            ' Remainders 0 and 1 give 0.
            Return ie.Length = 9 AndAlso Dv(ie, 8, Pesos(9, 8), Function(s) If(s Mod 11 < 2, 0, 11 - s Mod 11))
        End Function

    End Module

End Namespace
