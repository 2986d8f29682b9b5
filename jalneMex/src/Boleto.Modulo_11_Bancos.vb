' Computes modulo-11 check digits for boleto barcodes and slip numbers, and assembles one bank's
' barcode line. CN_DV is the entry point: it picks a per-bank routine by three-digit bank code,
' then applies per-bank rules that depend on whether the digit is for a barcode (X_Barras). Most
' routines share Resto_Modulo_11, which weights digits from the right with a cycling table.
' Modulo11BRB and Modulo_11_Cresol instead use fixed left-to-right tables. Codigo_Barras_Citibank
' builds a line and has CN_DV compute the general digit. On failure, errors are reported through
' Trata_Erros and "0" or an empty string is returned.
Imports ADODB
Imports Mivorio.Empresarial.Repositorio
Imports FirebirdSql.Data
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Enumeracoes
Imports Mivorio.Empresarial.Negocios.Exportacoes.Enumeracoes
Imports System.Xml.Serialization
Imports Mivorio.Empresarial.Negocios.ServicosBancarios
Imports Mivorio.Empresarial.Negocios.ServicosBancarios.Santander
Imports System.IO


Partial Public Class Boleto


    ''' <summary>
    ''' Has two modes: a non-blank Chave computes the key digit from Chave alone, while a blank
    ''' Chave computes the barcode digit from CodigoBarras. On any exception it calls Trata_Erros
    ''' and returns "0", since the Integer 0 is converted to the String result.
    ''' </summary>
    Public Shared Function Modulo11BRB(ByRef Chave As String, ByVal CodigoBarras As String) As String

        Try

            Dim Peso As Integer
            Dim Codigo As Integer
            Dim Digito As Integer
            Dim DigTotal As String
            Dim CodBarras As String
            Dim Base() As Integer
            Dim Total As Integer
            Dim i As Integer
            Dim cont As Integer


            '**** AQUI EH COMANDO DO DIGITO DO NOSSO NUMERO

            If String.IsNullOrWhiteSpace(Chave) = False Then

                ' The 24 weights run 7 down to 2 four times, read left to right. A key longer than
                ' 24 digits indexes past Base and throws, which ends in the "0" result. A
                ' non-digit character makes Convert.ToInt32 throw, with the same result.
                ReDim Base(23)

                Base(0) = 7
                Base(1) = 6
                Base(2) = 5
                Base(3) = 4
                Base(4) = 3
                Base(5) = 2
                Base(6) = 7
                Base(7) = 6
                Base(8) = 5
                Base(9) = 4
                Base(10) = 3
                Base(11) = 2
                Base(12) = 7
                Base(13) = 6
                Base(14) = 5
                Base(15) = 4
                Base(16) = 3
                Base(17) = 2
                Base(18) = 7
                Base(19) = 6
                Base(20) = 5
                Base(21) = 4
                Base(22) = 3
                Base(23) = 2

                CodBarras = (Chave)

                cont = 0
                Total = 0
                ' Example: for twenty-three zeros followed by "1", only the last digit counts,
                ' with weight 2. The total is 2, the remainder 2, and the digit 11 - 2 = 9.
                For i = 0 To CodBarras.Length - 1
                    Total = Total + (Convert.ToInt32(CodBarras(i).ToString) * Base(cont))
                    cont = cont + 1
                Next
                Digito = Total Mod 11
                If Digito = 0 Then
                    Codigo = 0
                ElseIf Digito = 1 Then
                    Dim Ultimo As Long

                    ' The key needs at least 24 characters here, and any characters after the 24th
                    ' are dropped when it is rebuilt. Raising the last digit (weight 2) adds 2 to
                    ' the total, or subtracts 18 when 9 wraps to 0. That moves a remainder of 1 to
                    ' 3 or 5, so the recursion runs once. Example: a key ending in "6" gives total
                    ' 12 and remainder 1. The key becomes "...7", with total 14, remainder 3 and
                    ' digit "8".
                    Ultimo = CLng(Chave.Substring(23, 1)) + 1

                    If Ultimo = 10 Then
                        Ultimo = 0
                    End If

                    Chave = Chave.Substring(0, 23) & Ultimo
                    ' The recursion sees the changed key, and Chave is ByRef, so the caller
                    ' gets the changed key back with its digit.
                    Return Modulo11BRB(Chave, "")
                Else
                    ' Remainders 2 to 10 give 9 down to 1. Together with the 0 case, the key digit
                    ' is always a single character.
                    Codigo = 11 - Digito
                End If

                Return (Codigo.ToString)

            End If

            '**** AQUI EH COMANDO DO DIGITO DO CODIGO DE BARRAS

            ReDim Base(42)

            ' These 43 weights, read left to right, equal weights 2 to 9 cycling from the
            ' rightmost digit of a 43-digit barcode. Digits past the 43rd are skipped by the
            ' length check in the loop.
            Base(0) = 4
            Base(1) = 3
            Base(2) = 2
            Base(3) = 9
            Base(4) = 8
            Base(5) = 7
            Base(6) = 6
            Base(7) = 5
            Base(8) = 4
            Base(9) = 3
            Base(10) = 2
            Base(11) = 9
            Base(12) = 8
            Base(13) = 7
            Base(14) = 6
            Base(15) = 5
            Base(16) = 4
            Base(17) = 3
            Base(18) = 2
            Base(19) = 9
            Base(20) = 8
            Base(21) = 7
            Base(22) = 6
            Base(23) = 5
            Base(24) = 4
            Base(25) = 3
            Base(26) = 2
            Base(27) = 9
            Base(28) = 8
            Base(29) = 7
            Base(30) = 6
            Base(31) = 5
            Base(32) = 4
            Base(33) = 3
            Base(34) = 2
            Base(35) = 9
            Base(36) = 8
            Base(37) = 7
            Base(38) = 6
            Base(39) = 5
            Base(40) = 4
            Base(41) = 3
            Base(42) = 2


            CodBarras = (CodigoBarras)

            cont = 0
            Total = 0
            For i = 0 To CodBarras.Length - 1
                If cont < Base.Length Then
                    Total = Total + (Convert.ToInt32(CodBarras(i).ToString) * Base(cont))
                End If
                cont = cont + 1
            Next
            ' Remainders 0, 1 and 10 all give 1, so the barcode digit is always 1 to 9. Example: a
            ' total of 30 gives remainder 8 and digit 3.
            Digito = Total Mod 11
            If Digito = 0 Then
                Codigo = 1
            ElseIf Digito = 10 Then
                Codigo = 1
            ElseIf Digito = 1 Then
                Codigo = 1
            Else
                Codigo = 11 - Digito
            End If
            Return (Codigo.ToString)

        Catch objException As Exception

            Call Trata_Erros(objException.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Only Nr_Pesos 43 or 13 fill the sum. Any other value leaves it at 0, which gives "1". Errors
    ''' go to Trata_Erros and return "0".
    ''' </summary>
    Public Shared Function Modulo_11_Cresol(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Try
            ' Pesos11 wraps through Mod, so any length works with 13. Pesos9 is read without
            ' wrapping, so more than 43 digits throws and the method returns "0".
            Dim Pesos11 As Integer() = {2, 7, 6, 5, 4, 3, 2, 7, 6, 5, 4, 3, 2} 'Módulo 11 para 13
            Dim Pesos9 As Integer() = {4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}
            Dim intNumeroAlterado As String = intNumero.ToString

            Dim intSomaTotal As Integer = 0
            Dim intMultiplicador As Integer = 0

            If Nr_Pesos = 43 Then
                For intInt As Integer = 0 To intNumeroAlterado.Length - 1
                    intSomaTotal = intSomaTotal + (Convert.ToInt32(intNumeroAlterado(intInt).ToString) * Pesos9(intMultiplicador))
                    intMultiplicador = intMultiplicador + 1
                Next
            End If

            If Nr_Pesos = 13 Then
                For intInt As Integer = 0 To intNumeroAlterado.Length - 1
                    intSomaTotal = intSomaTotal + (Convert.ToInt32(intNumeroAlterado(intInt).ToString) * Pesos11(intMultiplicador Mod Pesos11.Length))
                    intMultiplicador = intMultiplicador + 1
                Next
            End If

            Dim intResto As Integer = intSomaTotal Mod 11

            ' Example with Nr_Pesos 13: twelve zeros then "5" gives 5 × 2 = 10. Remainder 10 is
            ' above 9, so the digit is 1. Twelve zeros then "1" gives remainder 2 and digit 9.
            Select Case intResto
                Case 0, 1, Is > 9 'Cresol
                    intResto = 1
                Case Else
                    ' Subtracting 11 and flipping the sign equals 11 - remainder. Remainders 2 to
                    ' 9 reach here, so the result is 9 down to 2.
                    intResto = intResto - 11
                    If intResto < 0 Then intResto = intResto * -1
            End Select

            Dim intVerificador As Integer = intResto

            Return intVerificador.ToString
        Catch objException As Exception
            Call Trata_Erros(objException.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Remainder by 11 of the digits weighted from the rightmost one: Nr_Pesos 9 cycles 2 to 9, 7
    ''' cycles 2 to 7 and 4 cycles 3, 7, 9, 1, as in Modulo_11.
    ''' </summary>
    Private Shared Function Resto_Modulo_11(ByVal intNumero As String, ByVal Nr_Pesos As Long) As Integer
        Dim Pesos As Integer()
        Select Case Nr_Pesos
            Case 7 : Pesos = {2, 3, 4, 5, 6, 7}
            Case 4 : Pesos = {3, 7, 9, 1}
            Case Else : Pesos = {2, 3, 4, 5, 6, 7, 8, 9}
        End Select

        Dim Total As Integer = 0
        Dim Posicao As Integer = 0
        ' Example: "123" with Nr_Pesos 9 gives 3×2 + 2×3 + 1×4 = 16, remainder 5. An empty string
        ' gives 0. A non-digit character makes Convert.ToInt32 throw; that is not caught here, so
        ' it reaches the caller's handler.
        For i As Integer = intNumero.Length - 1 To 0 Step -1
            Total += Convert.ToInt32(intNumero(i).ToString()) * Pesos(Posicao Mod Pesos.Length)
            Posicao += 1
        Next
        Return Total Mod 11
    End Function

    ''' <summary>
    ''' The barcode digit of these banks: 11 minus the remainder, where 10 and 11 become 1.
    ''' </summary>
    Private Shared Function Digito_Modulo_11_Barras(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        ' Example: remainder 5 gives 6. Remainder 0 gives 11 and remainder 1 gives 10, and both
        ' become 1, so the result is always 1 to 9.
        Dim DV As Integer = 11 - Resto_Modulo_11(intNumero, Nr_Pesos)
        Return If(DV > 9, 1, DV).ToString()
    End Function

    ''' <summary>
    ''' Modulo_11_Santander and the eight wrappers below it all delegate to Digito_Modulo_11_Barras
    ''' unchanged. Altering that helper changes the digit for all nine bank codes that CN_DV routes
    ''' to them.
    ''' </summary>
    Public Shared Function Modulo_11_Santander(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Sicoob(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Itau(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Mercantil(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Safra(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Citibank(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_AutBank(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Daycoval(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    Public Shared Function Modulo_11_Sofisa(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Return Digito_Modulo_11_Barras(intNumero, Nr_Pesos)
    End Function

    ''' <summary>
    ''' Sicredi's free-field and barcode digit: 11 minus the remainder, where 10 and 11 become 0
    ''' (CN_DV turns the barcode's 0 into 1).
    ''' </summary>
    Public Shared Function Modulo_11_Sicredi(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        ' Example: remainder 1 gives 10 and remainder 0 gives 11, and both return "0". Remainder 5
        ' returns "6".
        Dim DV As Integer = 11 - Resto_Modulo_11(intNumero, Nr_Pesos)
        Return If(DV > 9, 0, DV).ToString()
    End Function

    ''' <summary>
    ''' HSBC's slip-number and barcode digit: 11 minus the remainder, where 10 and 11 become 0.
    ''' </summary>
    Public Shared Function Modulo_11_HSBC(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        Dim DV As Integer = 11 - Resto_Modulo_11(intNumero, Nr_Pesos)
        Return If(DV > 9, 0, DV).ToString()
    End Function

    ''' <summary>
    ''' Banrisul's second control digit: remainder 0 gives 0, any other 11 minus the remainder, so a
    ''' remainder of 1 gives 10, which the caller resolves by raising the first digit.
    ''' </summary>
    Public Shared Function Modulo_11_Banrisul(ByVal intNumero As String, ByVal Nr_Pesos As Long) As String
        ' A remainder of 1 returns the two-character "10". CN_DV turns that into 1 only in barcode
        ' mode; otherwise "10" reaches the caller as is.
        Dim Resto As Integer = Resto_Modulo_11(intNumero, Nr_Pesos)
        Return If(Resto = 0, 0, 11 - Resto).ToString()
    End Function

    ''' <summary>
    ''' Nr_Pesos is passed through to the chosen routine, except for the codes whose routines take
    ''' no weight count. The digit is returned as a string, normally one digit; it can also be "P"
    ''' for code "237", or "10" for code "041" outside barcode mode. On any exception it calls
    ''' Trata_Erros and returns "0".
    ''' </summary>
    Public Function CN_DV(ByVal Campo As String, ByVal Cd_Banco As String, ByVal X_Barras As Boolean, ByVal Nr_Pesos As Long) As String

        Try

            Dim DV As String = ""
            Dim NovoCampo As String = ""

            NovoCampo = Campo
            ' Chooses the routine that computes the raw digit for each bank code.
            Select Case Cd_Banco

                Case "033"    'Santander
                    DV = Modulo_11_Santander(NovoCampo, Nr_Pesos)

                Case "756"    'Sicoob
                    DV = Modulo_11_Sicoob(NovoCampo, Nr_Pesos)

                Case "341"    'Itau
                    DV = Modulo_11_Itau(NovoCampo, Nr_Pesos)

                Case "041"    'Banrisul
                    DV = Modulo_11_Banrisul(NovoCampo, Nr_Pesos)

                Case "389"    'Mercantil
                    DV = Modulo_11_Mercantil(NovoCampo, Nr_Pesos)

                Case "748"    'Sicredi
                    DV = Modulo_11_Sicredi(NovoCampo, Nr_Pesos)

                Case "422"    'Safra
                    DV = Modulo_11_Safra(NovoCampo, Nr_Pesos)

                Case "399"    'HSBC
                    DV = Modulo_11_HSBC(NovoCampo, Nr_Pesos)

                Case "745"    'Citibank
                    DV = Modulo_11_Citibank(NovoCampo, Nr_Pesos)

                Case "254"    'AutBank
                    DV = Modulo_11_AutBank(NovoCampo, Nr_Pesos)

                Case "707"    'Daycoval
                    DV = Modulo_11_Daycoval(NovoCampo, Nr_Pesos)

                Case "637"    'Sofisa
                    DV = Modulo_11_Sofisa(NovoCampo, Nr_Pesos)

                Case "070"  'BRB
                    ' Passing an empty key makes Modulo11BRB use its barcode branch, which treats
                    ' the whole field as barcode digits.
                    DV = Modulo11BRB("", NovoCampo)

                ' Codes "136", "084", "376" and "077" have no case in the second Select, so their
                ' routines' results are returned unchanged.
                Case "136" 'Unicredi
                    DV = CalcularDigitoVerificadorNossoNumeroUnicredi(NovoCampo)

                Case "084" ' Uniprime Norte
                    DV = Mivorio.Empresarial.Negocios.Exportacoes.Remessas.Uniprime.GeracaoRemessaUniprimeServico.GerarDv(NovoCampo)

                Case "376" 'JPMorgan
                    DV = Mivorio.Empresarial.Negocios.Exportacoes.Remessas.JPMORGAN.GeracaoRemessaJPMorganServico.GerarDVModulo11(NovoCampo)

                Case "077" ' BANCO INTER S.A
                    DV = Mivorio.Empresarial.Negocios.Exportacoes.Remessas.GeracaoRemessaInterServico.GerarDVModulo11(NovoCampo, Nr_Pesos)

                Case "133" 'Cresol
                    DV = Modulo_11_Cresol(NovoCampo, Nr_Pesos)

                ' Codes "001", "104", "237", "356", "085" and "091" reach here, as does any
                ' unlisted code, before their adjustments below.
                Case Else
                    DV = Modulo_11(NovoCampo, Nr_Pesos)

            End Select

            ' Rewrites the raw digit per bank code, mostly mapping 0, 10 and 11 to 1 in barcode
            ' mode. CDbl needs DV to be numeric at this point. Assigning the Integer 1 or 0 stores
            ' "1" or "0" in the string.
            Select Case Cd_Banco

                ' For code "001" the mapping applies whether or not X_Barras is set.
                Case "001"      'Banco do Brasil
                    If CDbl(DV) = 0 Then
                        DV = 1
                    End If
                    If CDbl(DV) = 10 Then
                        DV = 1
                    End If
                    If CDbl(DV) = 11 Then
                        DV = 1
                    End If

                ' For code "104", barcode mode maps 0 and anything above 9 to 1, and otherwise
                ' anything above 9 becomes 0.
                Case "104"      'Caixa Econômica Federal
                    'Teste: 1852400001700000141600120606253000515400

                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    Else
                        If CDbl(DV) > 9 Then
                            DV = 0
                        End If
                    End If

                ' For code "237" outside barcode mode, values above 9 become the letter "P" rather
                ' than a digit.
                Case "237"      'Bradesco
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                    Else
                        If CDbl(DV) = 0 Then
                            DV = 0
                        End If
                        If CDbl(DV) > 9 Then
                            DV = "P"
                        End If
                    End If

                ' Modulo_11_HSBC already returns 0 for 10 and 11, so in barcode mode the 0 → 1
                ' mapping is the one that takes effect.
                Case "399"      'HSBC
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 10 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                    End If

                ' Modulo_11_Sicredi returns 0 where the remainder is 0 or 1, and barcode mode
                ' turns that 0 into 1.
                Case "748" 'Sicredi 
                    If X_Barras = True Then

                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "356" 'Banco Real
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "033" 'Santander
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "341" 'Itaú
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If

                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                ' The "10" from Modulo_11_Banrisul becomes 1 here in barcode mode only.
                Case "041" 'Banrisul
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If

                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "756" 'Sicoob
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 10 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 11 Then
                            DV = 1
                        End If
                    End If

                ' Modulo_11_Mercantil yields 1 for remainders 0, 1 and 10. Outside barcode mode
                ' that 1 becomes 0.
                Case "389" 'Mercantil
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                    Else
                        If CDbl(DV) = 0 Then
                            DV = 0
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 0
                        End If
                    End If

                Case "422" 'Safra
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 10 Then
                            DV = 1
                        End If
                    End If

                Case "254" 'Paraná
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "707" 'Daycoval
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                ' Code "085" gets its raw digit from the Case Else routine. Code "133", which uses
                ' Modulo_11_Cresol, has no case here.
                Case "085" 'Cresol
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                Case "637" 'Sofisa
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If
                        If CDbl(DV) > 9 Then
                            DV = 1
                        End If
                    End If

                ' For code "091" outside barcode mode, both 10 and 11 become 0.
                Case "091" 'Credicil (Carrefour)
                    If X_Barras = True Then
                        If CDbl(DV) = 0 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 10 Then
                            DV = 1
                        End If
                        If CDbl(DV) = 1 Then
                            DV = 1
                        End If

                    Else
                        If CDbl(DV) = 10 Or CDbl(DV) = 11 Then
                            DV = 0
                        End If

                    End If

            End Select

            Return DV

        Catch objException As Exception

            Call Trata_Erros(objException.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return 0

        End Try

    End Function


    ''' <summary>
    ''' Looks the name up in the executing assembly's manifest and returns Nothing if no resource
    ''' matches. The caller owns the returned stream and must dispose it.
    ''' </summary>
    Public Function GetEmbeddedResourceStream(ByVal ResourceName As String) As Stream
        Return Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceName)
    End Function

    ''' <summary>
    ''' The pieces are concatenated in barcode order without the general digit. The parts are
    ''' expected to be digit strings already padded to their fixed widths. Errors are reported
    ''' through Trata_Erros and return an empty string.
    ''' </summary>
    Public Function Codigo_Barras_Citibank(ByVal Banco As String,
                                         ByVal Moeda As String,
                                         ByVal Fator_Vencimento As String,
                                         ByVal Valor As String,
                                         ByVal Campo_Livre As String) As String

        Try

            Dim Linha As String = ""
            Dim DV_Geral As String = ""

            ' The due-date factor is days since 07/10/1997, which needs the current culture to
            ' read dates as dd/MM/yyyy. For example, 17/10/1997 gives "0010". Factors above 9999
            ' wrap back to 1000 in CalcularFatorVencimento, as on the Citibank line, so the factor
            ' always has four digits.
            Linha = Banco & Moeda & Format(CInt(CalcularFatorVencimento(Fator_Vencimento)), "0000") & Valor & Campo_Livre
            ' Code "745" routes to Modulo_11_Citibank with weights 2 to 9 from the right. There is
            ' no adjustment case for it, so the digit is always 1 to 9.
            DV_Geral = CN_DV(Linha, "745", True, 9)
            ' Inserts the digit as the fifth character, after the bank and currency fields. Mid
            ' takes at most 43 characters from position 5, so a 43-character line becomes a
            ' 44-character barcode.
            Linha = Mid(Linha, 1, 4) & Trim(DV_Geral) & Mid(Linha, 5, 43)

            Return Linha

        Catch objException As Exception
            Call Trata_Erros(objException.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try

    End Function

End Class
