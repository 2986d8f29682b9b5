' Builds the 44-digit barcode and the formatted 47-digit typeable line of a boleto for the Sofisa,
' Safra and Unicred layouts, plus a standalone check digit for a Santander nosso número. Each
' barcode function joins bank, currency, due-date factor, value and free field, gets a general
' check digit from CN_DV and places it as the fifth character. The typeable-line functions then
' take that fifth character back out of a finished barcode, so a barcode must be produced first.
' Each field gets its own digit from DV_Linha_Digitavel. Every function reports exceptions through
' Trata_Erros and returns an empty string, which callers must treat as failure.
Imports System.Text
Imports nMivorio.ServicosBancarios.Cobranca
Imports System.Security.Cryptography.X509Certificates
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports Mivorio.Utilidades

Partial Public Class Boleto

#Region "Sofisa"

    ''' <summary>
    ''' The check digit is computed over the body without it and then spliced in after bank and
    ''' currency, so the result is one character longer than the joined body. The second argument to
    ''' CN_DV differs per bank.
    ''' </summary>
    Function Codigo_Barras_Sofisa(
                                ByVal Banco As String,
                                ByVal Moeda As String,
                                ByVal Fator_Vencimento As String,
                                ByVal Valor As String,
                                ByVal Campo_Livre As String
                                 ) As String
        Try
            Dim X As String = ""
            Dim Y As String = ""

            ' The four-digit factor comes from CalcularFatorVencimento, as for the other banks.
            X = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & "9" & Campo_Livre
            Y = CN_DV(X, "033", True, 9)
            ' Mid from position 5 returns whatever remains when the length asked for runs past the
            ' end, so the whole tail is kept. Trim drops any padding CN_DV may return.
            X = Mid(X, 1, 4) & Trim(Y) & Mid(X, 5, 44)
            Return X

        Catch ex As Exception
            ' The method name is added to the message so the log shows which bank routine failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unlike the Safra and Unicred versions, fields one to three are rebuilt from the agreement
    ''' number, nosso número and carteira instead of being cut from Ds_CodBarras. They agree with
    ''' the barcode only if Campo_Livre held the same digits in this order. Only the general check
    ''' digit is read from the barcode.
    ''' </summary>
    Function Linha_Digitavel_Sofisa(
                                    ByVal Banco As String,
                                    ByVal Moeda As String,
                                    ByVal Fator_Vencimento As String,
                                    ByVal Valor As String,
                                    ByVal Nr_Convenio As String,
                                    ByVal Nosso_Numero As String,
                                    ByVal Carteira As String,
                                    ByVal Ds_CodBarras As String
                                   ) As String
        Try
            Dim Campo1 As String = ""
            Dim Campo2 As String = ""
            Dim Campo3 As String = ""
            Dim Campo4 As String = ""

            'Campo 1
            Campo1 = Banco & Moeda & "9" & Mid(Nr_Convenio, 1, 4)
            Dim DV_Campo1 As String = DV_Linha_Digitavel(Campo1)
            Campo1 = Campo1 & DV_Campo1

            'Campo2
            Campo2 = Mid(Nr_Convenio, 5, 3) & Mid(Nosso_Numero, 1, 7)
            Dim DV_Campo2 As String = DV_Linha_Digitavel(Campo2)
            Campo2 = Campo2 & DV_Campo2

            'Campo3
            Campo3 = Mid(Nosso_Numero, 8, 6) & "0" & Carteira
            Dim DV_Campo3 As String = DV_Linha_Digitavel(Campo3)
            Campo3 = Campo3 & DV_Campo3

            'Campo4
            Campo4 = Mid(Ds_CodBarras, 5, 1) & CalcularFatorVencimento(Fator_Vencimento)    'Fator_Vencimento
            Campo4 = Campo4 & Valor

            Dim Campo_Final As String = Campo1 & Campo2 & Campo3 & Campo4

            ' The mask holds 10 + 11 + 11 + 1 + 14 = 47 digits. It adds the dots and spaces, so
            ' Campo_Final must be bare digits in exactly that order.
            Dim sAux As New System.ComponentModel.MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            sAux.Set(Campo_Final)
            Campo_Final = sAux.ToString

            Return Campo_Final

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function

#End Region

#Region "Safra"

    ''' <summary>
    ''' The free field follows the value directly, with no fixed "9" as in the Sofisa layout.
    ''' Nr_Banco_Correspondente is not used in building the result.
    ''' </summary>
    Function Codigo_Barras_Safra(
                                  ByVal Banco As String,
                                  ByVal Moeda As String,
                                  ByVal Fator_Vencimento As String,
                                  ByVal Valor As String,
                                  ByVal Nr_Banco_Correspondente As String,
                                  ByVal Campo_Livre As String
                                 ) As String
        Try

            Dim X As String = ""
            Dim Y As String = ""

            X = Banco & Moeda &
                CalcularFatorVencimento(Fator_Vencimento) &
                Valor &
                Campo_Livre

            Y = CN_DV(X, "422", True, 9)
            ' Mid with 43 takes the rest of the body, the same as the Sofisa variant, whenever the
            ' body is 43 digits.
            X = Mid(X, 1, 4) & Trim(Y) & Mid(X, 5, 43)
            Return X

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function

    Function Linha_Digitavel_Safra(
                                    ByVal Banco As String,
                                    ByVal Moeda As String,
                                    ByVal Fator_Vencimento As String,
                                    ByVal Valor As String,
                                    ByVal Nr_Banco_Correspondente As String,
                                    ByVal Ds_CodBarras As String
                                   ) As String

        Dim Campo1 As String
        Dim Campo2 As String
        Dim Campo3 As String
        Dim Campo4 As String

        Try


            ' Fields one to three are sliced from the finished barcode, so Ds_CodBarras must be
            ' the 44-digit output of Codigo_Barras_Safra with its check digit already at position
            ' 5.
            Campo1 = Banco & Moeda

            ' Positions 20 to 44 of the barcode come after 3 bank, 1 check, 4 factor and 10 value
            ' digits. They are split here as 5 + 10 + 10.
            Campo1 &= Mid(Ds_CodBarras, 20, 5)

            Dim Digito_Verificado_1 As String = DV_Linha_Digitavel(Campo1)

            Campo1 &= Digito_Verificado_1

            Campo2 = Mid(Ds_CodBarras, 25, 10)

            Dim Digito_Verificado_2 As String = DV_Linha_Digitavel(Campo2)

            Campo2 &= Digito_Verificado_2

            Campo3 = Mid(Ds_CodBarras, 35, 10)

            Dim Digito_Verificado_3 As String = DV_Linha_Digitavel(Campo3)

            Campo3 &= Digito_Verificado_3

            ' The check digit sits at position 5 because the barcode functions insert it after
            ' bank and currency.
            Campo4 = Mid(Ds_CodBarras, 5, 1)

            Campo4 = "" & Campo4

            Campo4 &= CalcularFatorVencimento(Fator_Vencimento)

            Campo4 &= Valor


            Dim Campo_Final As String = Campo1 & Campo2 & Campo3 & Campo4

            Dim sAux As New System.ComponentModel.MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")

            sAux.Set(Campo_Final)

            Campo_Final = sAux.ToString

            Return Campo_Final

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function
#End Region


#Region "Banco Única"
    ''' <summary>
    ''' Same construction as the Safra barcode. String.Insert at zero-based index 4 puts the digit
    ''' in fifth place, for example "0919" + body tail becomes "0919D…".
    ''' </summary>
    Function CodigoBarrasUNICRED(
                                  ByVal banco As String,
                                  ByVal moeda As String,
                                  ByVal vencimento As String,
                                  ByVal valor As String,
                                  ByVal campoLivre As String
                                 ) As String
        Try

            Dim codigoBarras As String = ""
            Dim DigitoVerificadorCodigoBarras As String = ""

            codigoBarras = banco & moeda & CalcularFatorVencimento(vencimento) & valor & campoLivre
            DigitoVerificadorCodigoBarras = CN_DV(codigoBarras, "091", True, 9)

            codigoBarras = codigoBarras.Insert(4, DigitoVerificadorCodigoBarras)

            Return codigoBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same field split as Linha_Digitavel_Safra, positions 20–24, 25–34 and 35–44 plus the
    ''' barcode's fifth character. codigoBarras must already contain its check digit.
    ''' </summary>
    Function LinhaDigitavelUNICRED(
                                   ByVal banco As String,
                                   ByVal moeda As String,
                                   ByVal vencimento As String,
                                   ByVal valor As String,
                                   ByVal codigoBarras As String,
                                   ByVal digitoVerificador As String
                                  ) As String
        Try
            Dim campo1 As String = ""
            Dim campo2 As String = ""
            Dim campo3 As String = ""
            Dim campo4 As String = ""
            Dim campoFinal As String = ""

            campo1 = banco & moeda & Mid(codigoBarras, 20, 5)
            campo1 &= DV_Linha_Digitavel(campo1)

            campo2 = Mid(codigoBarras, 25, 10)
            campo2 &= DV_Linha_Digitavel(campo2)

            campo3 = Mid(codigoBarras, 35, 10)
            campo3 &= DV_Linha_Digitavel(campo3)

            campo4 = Mid(codigoBarras, 5, 1)
            campo4 = campo4
            campo4 &= CalcularFatorVencimento(vencimento)
            campo4 &= valor

            campoFinal = campo1 & campo2 & campo3 & campo4
            Dim maskedFinal As New System.ComponentModel.MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            maskedFinal.Set(campoFinal)
            campoFinal = maskedFinal.ToString
            Return campoFinal

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Santander"

    ''' <summary>
    ''' Shared, so it can be called without a Boleto instance. Each digit at index i is multiplied
    ''' by weight i counted from the left, only the last digit of each product is added, and the
    ''' result is the complement to 10 of the sum's last digit.
    ''' </summary>
    Public Shared Function DV_NossoNumero_Santander(ByVal intNumero As String) As String
        Try

            Dim intMultiplicador As Integer
            Dim intSoma As Integer
            Dim intRestoDivisao As Integer
            Dim intPosicao As Integer
            Dim intResultado As Integer

            Dim multiplicador() As Integer = {7, 3, 1, 9, 7, 3, 1, 9, 7, 3}

            Dim Num As String = intNumero.ToString

            intSoma = 0
            intMultiplicador = 0

            ' The position is tied to the loop counter, so digits line up with weights from the
            ' left even though the loop runs backwards. More than 10 digits run past the array and
            ' end in the catch, which returns "".
            intPosicao = Num.Length - 1

            For intContador As Integer = Num.Length - 1 To 0 Step -1
                intMultiplicador = System.Convert.ToInt32(Num(intContador).ToString()) * multiplicador(intPosicao)
                ' Example "123": 1×7=7, 2×3=6, 3×1=3, sum 16, last digit 6, result 10−6=4. For
                ' "9", 9×7=63 adds only 3, giving 7.
                intSoma += CDbl(Microsoft.VisualBasic.Right(intMultiplicador, 1))
                intPosicao -= 1
            Next

            ' Only the units digit of the sum is used, so a sum of 20 gives 0 and a check digit of
            ' 0.
            intRestoDivisao = Microsoft.VisualBasic.Right(intSoma, 1)

            intResultado = 0
            If intRestoDivisao = 10 Then
                intResultado = 0
            ElseIf (intRestoDivisao Mod 10) = 0 Then
                intResultado = 0
            Else
                intResultado = 10 - intRestoDivisao
            End If

            DV_NossoNumero_Santander = intResultado.ToString
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "")
            ' Nothing, a non-digit character, or too many digits all end here with an empty
            ' string. An empty input does not fail and returns "0".
            Return ""
        End Try
    End Function

#End Region

End Class
