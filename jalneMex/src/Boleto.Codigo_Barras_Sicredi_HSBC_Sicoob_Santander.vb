' Builds the numeric barcode and the formatted typeable line of a boleto for several banks, as
' part of the Boleto class. Each barcode method joins bank, currency, due-date factor, amount and
' a bank-specific free field, asks CN_DV for the general check digit with the bank's code, and
' inserts that digit as the fifth character. Each typeable-line method rebuilds the free field as
' three groups, appends a DV_Linha_Digitavel digit to each, then adds the barcode's fifth
' character and the factor plus amount, and lays the digits into a fixed mask. Because the line
' reads position 5 of Ds_CodBarras, the barcode has to be built first. CalcularFatorVencimento is
' shared by both sides, and every public method reports exceptions through Trata_Erros and returns
' an empty string.
Imports System.ComponentModel
Imports nMivorio.ServicosBancarios.Cobranca

Partial Public Class Boleto

#Region "Modelo_Arquivo_CNAB"

#Region "Viacred"
    ''' <summary>
    ''' Typeable line whose second group is built from part of the checking account rather than from
    ''' barcode positions 25-34.
    ''' </summary>
    Public Function Linha_Digitavel_Viacred(ByVal Banco As String,
                                     ByVal Moeda As String,
                                     ByVal Fator_Vencimento As String,
                                     ByVal Valor As String,
                                     ByVal Ds_CodBarras As String,
                                     ByVal Ds_ContaCorrente As String) As String
        Try
            ' Positions 20-24 of a 44-digit barcode are the first five free-field digits, since
            ' bank (3), currency (1), check digit (1), factor (4) and amount (10) fill positions
            ' 1-19; with the check digit B1 is 10 digits.
            Dim B1 As String = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            ' Barcode position 25, the first eight characters of Ds_ContaCorrente and barcode
            ' position 34 make ten digits before the check digit, so the account must supply
            ' eight.
            Dim B2 As String = Mid(Ds_CodBarras, 25, 1) & Mid(Ds_ContaCorrente, 1, 8) & Mid(Ds_CodBarras, 34, 1)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            ' Mid stops at the end of the string, so on a 44-character barcode this returns the
            ' ten characters at positions 35-44.
            Dim B3 As String = Mid(Ds_CodBarras, 35, 11)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            ' The general check digit is copied from the barcode rather than recalculated, so
            ' Ds_CodBarras must already carry it.
            B4 = Mid(Ds_CodBarras, 5, 1)
            B5 = Fator_Vencimento
            B5 = CalcularFatorVencimento(B5)
            ' Fator_Vencimento is a date string here, not a factor; it is converted, and the
            ' amount follows it to make the final group.
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            ' The backslash makes each dot a literal and spaces are literals, so the mask holds 47
            ' digit slots grouped 5.5 5.6 5.6 1 14, matching B1 (10), B2 (11), B3 (11), B4 (1) and
            ' B5 (14).
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            ' Set fills the digit slots from left to right; a non-digit or more than 47 characters
            ' makes it return False without filling the mask, and a shorter string leaves the
            ' trailing slots unassigned.
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            ' The message is joined with the current method's name for Trata_Erros, and the caller
            ' gets an empty string, which is the only failure signal these methods give.
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Cod Barras Sicredi"
    ''' <summary>
    ''' Sicredi barcode: the free field gets its own check digit from CN_DV before the general check
    ''' digit is computed over the whole string.
    ''' </summary>
    Public Function Codigo_Barras_Sicredi(ByVal Banco As String,
                                          ByVal Moeda As String,
                                          ByVal Fator_Vencimento As String,
                                          ByVal Valor As String,
                                          ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""
            Dim DV_Campo_Livre As String = ""

            ' The False argument and bank code 748 make this the free-field digit; it is appended
            ' after Campo_Livre, so Campo_Livre supplies the first 24 of the 25 free-field
            ' positions.
            DV_Campo_Livre = CN_DV(Campo_Livre, "748", False, 9)

            ' Without the general check digit this string is 43 characters when every part has its
            ' expected length.
            StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre & DV_Campo_Livre

            ' The general digit is computed over the 43 characters before insertion, so it never
            ' covers itself.
            DV = CN_DV(StrAux, "748", True, 9)

            ' The digit goes in after the first four characters, for example "7489" & DV & 39
            ' digits gives 44; Trim drops any spaces in CN_DV's result.
            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Cod Barras Sicredi 240"
    ''' <summary>
    ''' Runs exactly the same steps as Codigo_Barras_Sicredi, with the same bank code and arguments
    ''' to CN_DV.
    ''' </summary>
    Public Function Codigo_Barras_Sicredi240(ByVal Banco As String,
                                          ByVal Moeda As String,
                                          ByVal Fator_Vencimento As String,
                                          ByVal Valor As String,
                                          ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""
            Dim DV_Campo_Livre As String = ""

            DV_Campo_Livre = CN_DV(Campo_Livre, "748", False, 9)

            StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre & DV_Campo_Livre

            DV = CN_DV(StrAux, "748", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha Digitavel Sicredi"
    ''' <summary>
    ''' The free field is read straight from the barcode in three slices of 5, 10 and 10 digits,
    ''' each followed by its own check digit.
    ''' </summary>
    Public Function Linha_Digitavel_Sicredi(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal Fator_Vencimento As String,
                                            ByVal Valor As String,
                                            ByVal Ds_CodBarras As String) As String
        Try
            Dim B1 As String = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            ' Positions 25-34 and then 35-44 are the rest of the free field, ten digits each.
            Dim B2 As String = Mid(Ds_CodBarras, 25, 10)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            Dim B3 As String = Mid(Ds_CodBarras, 35, 10)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            B5 = Fator_Vencimento
            B5 = CalcularFatorVencimento(B5)
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
           & "Natureza do Evento: " & _
           System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Codigo_Barras_HSBC"
    ''' <summary>
    ''' HSBC barcode: the free field is Nr_Nosso_Numero followed by Campo_Livre, so together they
    ''' must fill 25 positions.
    ''' </summary>
    Public Function Codigo_Barras_HSBC(ByVal Banco As String,
                                       ByVal Moeda As String,
                                       ByVal Fator_Vencimento As String,
                                       ByVal Valor As String,
                                       ByVal Nr_Nosso_Numero As String,
                                       ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""
            Dim PV As String = ""

            ' The last character of Campo_Livre selects the branch; the string placed in StrAux
            ' has the same layout in both.
            If Right(Campo_Livre, 1) = "1" Then
                StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Nr_Nosso_Numero & Campo_Livre
            Else

                PV = CN_DV(Nr_Nosso_Numero, "399", False, 7)
                If PV = 1 Then
                    PV = 0
                End If
                StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Nr_Nosso_Numero & Campo_Livre

            End If

            ' The general check digit uses bank code 399 over the 43 characters and is then
            ' inserted as the fifth character.
            DV = CN_DV(StrAux, "399", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_HSBC"
    ''' <summary>
    ''' HSBC typeable line: the free-field groups are rebuilt from nosso número, agency and account
    ''' or agreement number, using the barcode only for a few trailing digits and its check digit.
    ''' </summary>
    Public Function Linha_Digitavel_HSBC(ByVal Banco As String,
                                         ByVal Moeda As String,
                                         ByVal Nr_Nosso_Numero As String,
                                         ByVal Nr_Agencia As String,
                                         ByVal Fator_Vencimento As String,
                                         ByVal Valor As String,
                                         ByVal Nr_Conta_Corrente_Convenio As String,
                                         ByVal Ds_CodBarras As String) As String
        Try
            Dim B1 As String
            Dim B2 As String
            Dim B3 As String
            Dim DV As String
            Dim B4 As String
            Dim B5 As String

            ' A final barcode digit of "1" selects the layout that starts with the nosso número;
            ' any other digit selects the one that starts with the account or agreement number.
            If Right(Ds_CodBarras, 1) = "1" Then

                ' Bank and currency take four digits, so five nosso-número digits complete the
                ' nine that precede the check digit.
                B1 = Banco & Moeda & Mid(Nr_Nosso_Numero, 1, 5)
                DV = DV_Linha_Digitavel(B1)
                B1 = B1 & DV

                ' Mid with Len as the length takes every character from position 6 on, so the
                ' remaining nosso-número digits and Nr_Agencia must add up to ten.
                B2 = Mid(Nr_Nosso_Numero, 6, Len(Nr_Nosso_Numero)) & Nr_Agencia
                DV = DV_Linha_Digitavel(B2)
                B2 = B2 & DV

                ' Barcode positions 42-43 and a literal "1" close this group, so
                ' Nr_Conta_Corrente_Convenio must supply seven digits.
                B3 = Nr_Conta_Corrente_Convenio & Mid(Ds_CodBarras, 42, 2) & "1"
                DV = DV_Linha_Digitavel(B3)
                B3 = B3 & DV

                B4 = Mid(Ds_CodBarras, 5, 1)
            Else

                ' Here the first five digits of the account or agreement number start the free
                ' field.
                B1 = Banco & Moeda & Mid(Nr_Conta_Corrente_Convenio, 1, 5)
                DV = DV_Linha_Digitavel(B1)
                B1 = B1 & DV

                ' Characters 6-7 of the account or agreement number and the first eight of the
                ' nosso número make the ten digits of the second group.
                B2 = Mid(Nr_Conta_Corrente_Convenio, 6, 2) & Mid(Nr_Nosso_Numero, 1, 8)
                DV = DV_Linha_Digitavel(B2)
                B2 = B2 & DV

                ' Nosso-número positions 9-13 and barcode positions 40-44 make the ten digits of
                ' the third group.
                B3 = Mid(Nr_Nosso_Numero, 9, 5) & Mid(Ds_CodBarras, 40, 5)
                DV = DV_Linha_Digitavel(B3)
                B3 = B3 & DV

                B4 = Mid(Ds_CodBarras, 5, 1)

            End If

            ' The final group repeats the barcode's factor and amount, so the same date string
            ' must be passed to both methods.
            B5 = Fator_Vencimento
            B5 = CalcularFatorVencimento(B5)

            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "DV_Linha_Digital"
    ''' <summary>
    ''' With no As clause the result is an Object holding DV_Mod10's value; callers join it to
    ''' strings with &amp;.
    ''' </summary>
    Public Function DV_Linha_Digitavel(ByVal Campo As String)

        Try
            Dim Str_Multiplicado As String = Campo
            Dim DV As String

            DV = DV_Mod10(Str_Multiplicado)

            Return DV
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""

        End Try
    End Function
#End Region

#Region "CodigoBarrasSicoob"
    ''' <summary>
    ''' Sicoob barcode: carteira, agency and Campo_Livre are joined in that order to form the free
    ''' field, then the digit from bank code 756 is inserted.
    ''' </summary>
    Public Function Codigo_Barras_Sicoob(ByVal Banco As String,
                                          ByVal Moeda As String,
                                          ByVal Fator_Vencimento As String,
                                          ByVal Valor As String,
                                          ByVal Nr_Carteira As String,
                                          ByVal Nr_Agencia As String,
                                          ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Nr_Carteira & Nr_Agencia & Campo_Livre

            DV = CN_DV(StrAux, "756", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Free field is a fixed "9", agency, contract, nosso número and modality in that order;
    ''' numeroCarteira is accepted but does not enter the string.
    ''' </summary>
    Public Function Codigo_Barras_Sicoob_Novo(ByVal banco As String,
                                              ByVal moeda As String,
                                              ByVal fatorVencimento As String,
                                              ByVal valor As String,
                                              ByVal numeroCarteira As String,
                                              ByVal numeroAgencia As String,
                                              ByVal numeroModalidade As String,
                                              ByVal nossoNumero As String,
                                              ByVal numeroContrato As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            ' nova constante para carteira: 9
            StrAux = banco & moeda & CalcularFatorVencimento(fatorVencimento) & valor & "9" & numeroAgencia & numeroContrato & nossoNumero & numeroModalidade

            ' The check digit is computed and inserted exactly as in Codigo_Barras_Sicoob.
            DV = CN_DV(StrAux, "756", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "CodigoBarrasCresol"
    ''' <summary>
    ''' Cresol barcode: Campo_Livre is used as given, and CN_DV is called with 43 as its last
    ''' argument where the other banks pass 9.
    ''' </summary>
    Public Function Codigo_Barras_Cresol(ByVal Banco As String,
                                          ByVal Moeda As String,
                                          ByVal Fator_Vencimento As String,
                                          ByVal Valor As String,
                                          ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre

            DV = CN_DV(StrAux, "133", True, 43)

            ' Mid(StrAux, 5, 43) returns only what exists, so a 43-character input still gives a
            ' 44-character barcode.
            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_Sicoob"
    ''' <summary>
    ''' Turns a date string into the number of days since the base date literal, wrapping values
    ''' above 9999.
    ''' </summary>
    Private Function CalcularFatorVencimento(data As String) As String
        ' CDate parses both the literal and data with the current culture's date order, so data
        ' must use that same order; formatting with "0000" and converting back gives the same
        ' integer, so leading zeros are lost.
        Dim fator As Integer = Convert.ToInt32(Format(DateDiff(DateInterval.Day, CDate("07/10/1997"), CDate(data)), "0000"))

        ' The wrap keeps the factor at four digits: 9999 days stays 9999, 10000 becomes 1000 and
        ' 10500 becomes 1500.
        If (fator > 9999) Then fator -= 9000

        ' The Integer is converted to String without padding, so 850 days returns "850", three
        ' characters.
        Return fator
    End Function

    ''' <summary>
    ''' Sicoob typeable line: the second and third groups come from the barcode, while the first is
    ''' rebuilt from the parameters.
    ''' </summary>
    Public Function Linha_Digitavel_Sicoob(ByVal Banco As String,
                                           ByVal Moeda As String,
                                           ByVal Fator_Vencimento As String,
                                           ByVal Valor As String,
                                           ByVal Nr_Carteira As String,
                                           ByVal Nr_Agencia As String,
                                           ByVal Ds_CodBarras As String) As String
        Try
            ' Nr_Carteira and Nr_Agencia are taken whole, so together they must be five digits for
            ' B1 to fill its ten-digit group.
            Dim B1 As String = Banco & Moeda & Nr_Carteira & Nr_Agencia
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            Dim B2 As String = Mid(Ds_CodBarras, 25, 10)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            Dim B3 As String = Mid(Ds_CodBarras, 35, 10)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            B5 = CalcularFatorVencimento(Fator_Vencimento)
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the groups from the same pieces Codigo_Barras_Sicoob_Novo puts in its free field;
    ''' Nr_Carteira does not enter the result.
    ''' </summary>
    Public Function Linha_Digitavel_Sicoob_Novo(ByVal Banco As String,
                                                ByVal Moeda As String,
                                                ByVal Fator_Vencimento As String,
                                                ByVal Valor As String,
                                                ByVal Nr_Carteira As String,
                                                ByVal Nr_Agencia As String,
                                                ByVal Ds_CodBarras As String,
                                                ByVal nossoNumero As String,
                                                ByVal numeroContrato As String,
                                                ByVal numeroModalidade As String) As String
        Try
            ' The integer 9 is converted to "9" by &, matching the fixed "9" in the barcode;
            ' Nr_Agencia must then be four digits.
            Dim B1 As String = Banco & Moeda & 9 & Nr_Agencia
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            ' The contract plus the first nosso-número digit must make ten digits, so
            ' numeroContrato needs nine.
            Dim B2 As String = numeroContrato & Mid(nossoNumero, 1, 1)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            ' Nosso-número positions 2-10 plus the modality complete the third ten-digit group.
            Dim B3 As String = Mid(nossoNumero, 2, 9) & numeroModalidade
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            B5 = CalcularFatorVencimento(Fator_Vencimento)
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_Cresol"
    ''' <summary>
    ''' The three groups are sliced from campo_livre itself (positions 1-5, 6-15 and 16-25);
    ''' Nr_Carteira and Nr_Agencia are not used.
    ''' </summary>
    Public Function Linha_Digitavel_Cresol(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal Fator_Vencimento As String,
                                            ByVal Valor As String,
                                            ByVal Nr_Carteira As String,
                                            ByVal Nr_Agencia As String,
                                            ByVal Ds_CodBarras As String,
                                            ByVal campo_livre As String) As String
        Try
            Dim B1 As String = Banco & Moeda & Mid(campo_livre, 1, 5)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            Dim B2 As String = Mid(campo_livre, 6, 10)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            Dim B3 As String = Mid(campo_livre, 16, 10)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            B5 = Fator_Vencimento
            B5 = CalcularFatorVencimento(B5)
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "CodigoBarrasMercantil"
    ''' <summary>
    ''' Mercantil barcode, built like the others but with the four-digit padded factor and bank code
    ''' 389.
    ''' </summary>
    Public Function Codigo_Barras_Mercantil(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal Fator_Vencimento As String,
                                            ByVal Valor As String,
                                            ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            ' Uses the wrapped factor from CalcularFatorVencimento and keeps leading zeros, so it
            ' always fills four positions.
            ' Linha_Digitavel_Mercantil uses the same expression, so the barcode and line stay
            ' consistent.
            StrAux = Banco & Moeda & Format(CInt(CalcularFatorVencimento(Fator_Vencimento)), "0000") & Valor & Campo_Livre

            DV = CN_DV(StrAux, "389", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_Mercantil"
    Public Function Linha_Digitavel_Mercantil(ByVal Banco As String,
                                              ByVal Moeda As String,
                                              ByVal Fator_Vencimento As String,
                                              ByVal Valor As String,
                                              ByVal Ds_CodBarras As String) As String
        Try
            Dim B1 As String = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            Dim B2 As String = Mid(Ds_CodBarras, 25, 10)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            Dim B3 As String = Mid(Ds_CodBarras, 35, 10)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            ' Padding keeps B5 at 14 digits when the factor is below 1000, for example 850 becomes
            ' "0850".
            B5 = Format(CInt(CalcularFatorVencimento(Fator_Vencimento)), "0000")
            B5 = B5 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "CodigoBarrasReal"
    ''' <summary>
    ''' No due-date factor is inserted, so everything after the currency digit comes from Valor and
    ''' Campo_Livre; Fator_Vencimento is not used.
    ''' </summary>
    Public Function Codigo_Barras_Real(ByVal Banco As String,
                                        ByVal Moeda As String,
                                        ByVal Fator_Vencimento As String,
                                        ByVal Valor As String,
                                        ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            StrAux = Banco & Moeda & Valor & Campo_Livre

            ' The check digit is computed with bank code 356 over the joined string and inserted
            ' as the fifth character.
            DV = CN_DV(StrAux, "356", True, 9)

            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 43)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_Real"
    ''' <summary>
    ''' Reads the free field from the barcode like the Sicredi line, but the last group is Valor
    ''' alone.
    ''' </summary>
    Public Function Linha_Digitavel_Real(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal Fator_Vencimento As String,
                                            ByVal Valor As String,
                                            ByVal Ds_CodBarras As String) As String
        Try
            Dim B1 As String = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            Dim B2 As String = Mid(Ds_CodBarras, 25, 10)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            Dim B3 As String = Mid(Ds_CodBarras, 35, 10)
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            Dim B4 As String
            Dim B5 As String
            B4 = Mid(Ds_CodBarras, 5, 1)
            ' Valor alone makes the final group, matching Codigo_Barras_Real where Valor also
            ' stands without a factor; it must be 14 digits to fill the group.
            B5 = Valor

            Dim StrAux As String = B1 & B2 & B3 & B4 & B5
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)
            Return NewStr.ToString

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "CodigoBarrasSantander"
    ''' <summary>
    ''' Santander barcode: a fixed "9" starts the free field, so Campo_Livre supplies the other 24
    ''' positions.
    ''' </summary>
    Public Function Codigo_Barras_Santander(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal Fator_Vencimento As String,
                                            ByVal Valor As String,
                                            ByVal Campo_Livre As String) As String
        Try
            Dim StrAux As String = ""
            Dim DV As String = ""

            StrAux = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & "9" & Campo_Livre

            DV = CN_DV(StrAux, "033", True, 9)

            ' Length 44 instead of 43 only changes the result if StrAux is longer than 43
            ' characters.
            StrAux = Mid(StrAux, 1, 4) & Trim(DV) & Mid(StrAux, 5, 44)

            Return StrAux

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#Region "Linha_Digitavel_Santander"
    ''' <summary>
    ''' The free field is rebuilt from Nr_Convenio, Nosso_Numero, a fixed "0" and Carteira rather
    ''' than read from Ds_CodBarras, so these must be the values used to build the barcode's
    ''' Campo_Livre.
    ''' </summary>
    Public Function Linha_Digitavel_Santander(ByVal Banco As String,
                                              ByVal Moeda As String,
                                              ByVal Fator_Vencimento As String,
                                              ByVal Valor As String,
                                              ByVal Nr_Convenio As String,
                                              ByVal Nosso_Numero As String,
                                              ByVal Carteira As String,
                                              ByVal Ds_CodBarras As String) As String
        Try
            ' "9" and the first four agreement digits follow bank and currency, which makes nine
            ' digits before the check digit.
            Dim B1 As String = Banco & Moeda & "9" & Mid(Nr_Convenio, 1, 4)
            Dim DV As String = DV_Linha_Digitavel(B1)
            B1 = B1 & DV
            ' Agreement digits 5-7 and nosso-número digits 1-7 make ten digits, so the agreement
            ' is expected to be seven characters.
            Dim B2 As String = Mid(Nr_Convenio, 5, 3) & Mid(Nosso_Numero, 1, 7)
            DV = DV_Linha_Digitavel(B2)
            B2 = B2 & DV
            ' Nosso-número digits 8-13, the literal "0" and Carteira must come to ten, so Carteira
            ' needs three digits.
            Dim B3 As String = Mid(Nosso_Numero, 8, 6) & "0" & Carteira
            DV = DV_Linha_Digitavel(B3)
            B3 = B3 & DV
            ' The barcode's check digit, the factor and the amount form one string here instead of
            ' separate B4 and B5; the mask still splits it into the 1-digit and 14-digit groups.
            Dim B4 As String = Mid(Ds_CodBarras, 5, 1) & CalcularFatorVencimento(Fator_Vencimento)
            B4 = B4 & Valor

            Dim StrAux As String = B1 & B2 & B3 & B4
            Dim NewStr As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            NewStr.Set(StrAux)

            Return NewStr.ToString
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine _
            & "Natureza do Evento: " & _
            System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function
#End Region

#End Region

End Class
