' Assembles payment-slip barcode strings and the matching formatted typeable lines for a set of
' banks, as part of the partial Boleto class. Each barcode builder concatenates bank, currency, a
' due-date factor from CalcularFatorVencimento, the amount and a bank-specific free field, then
' inserts a digit from a helper after the fourth character. Each line builder slices that finished
' barcode back into three fields with their own digits, copies the barcode's fifth character, and
' appends the factor and amount from its own arguments, so the barcode must be built first. Every
' public builder catches any exception, passes the message and method name to Trata_Erros and
' returns an empty string. Option Strict Off matters where digit strings are compared with and
' added to integers.
Option Strict Off
Option Explicit On

Imports nMivorio.ServicosBancarios.Cobranca
Imports Mivorio.Empresarial.Entities.ContasReceber
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports iTextSharp.text.html
Imports Mivorio.Empresarial.BD

Imports System.Linq.Enumerable
Imports System.ComponentModel
Imports Mivorio.Empresarial.Negocios
Imports nMivorio.ServicosBancarios.Core
Imports nMivorio.Utils.Extensions
Imports nMivorio.ServicosBancarios.Core.Entities.Cobranca
Imports Mivorio.Empresarial.Entities.CentroCusto
Imports Mivorio.Empresarial.Entities.Aditivos
Imports Mivorio.Empresarial.Entities.Comuns
Imports Mivorio.Empresarial.Entities.ContasPagar
Imports Mivorio.Empresarial.Entities.Fiscal
Imports Mivorio.Empresarial.Entities.PartidaDeCusto
Imports nMivorio.ServicosBancarios.Core.Entities
Imports Mivorio.Empresarial.Utilitarios

Imports Mivorio.Empresarial.BD.SimuladorInsert
Imports nMivorio.Utils.Querying
Imports Mivorio.Empresarial.Entities

Partial Public Class Boleto

#Region "Citibank"

    ''' <summary>
    ''' Builds the line from a finished barcode. The free field at positions 20-44 of Ds_CodBarras
    ''' is cut into 5, 10 and 10 characters, and each field gets a digit from DV_Linha_Digitavel.
    ''' The barcode's fifth character and then the factor and Valor follow. With a 3-character Banco
    ''' and 1-character Moeda, the groups come to 10, 11, 11, 1 and 14 digits, the 47 the mask
    ''' expects.
    ''' </summary>
    Public Function Linha_Digitavel_Citibank(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            ' Both operands are strings, so + concatenates here just as & does in the other line
            ' builders.
            sNrCampo = Banco + Moeda + Mid(Ds_CodBarras, 20, 5)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            ' Position 5 of the barcode holds the digit inserted by the barcode builder; it is
            ' copied as is, not recomputed.
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            'Quinta Parte a mesma do Codigo de Barras
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            ' The factor above counts days from the base date; 3 July 2000 gives "1000", and past
            ' 9999 it starts again at 1000. A date before the base gives a minus sign, which shifts
            ' the 14-digit tail off the mask.
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            ' The mask only inserts dots and spaces around 47 digit slots grouped 5.5 5.6 5.6 1
            ' 14; it does not reorder anything, so the concatenated string must already hold the
            ' digits in final order.
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_Citibank = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Citibank = ""
        End Try

    End Function
#End Region


#Region "Banco do Brasil"
    ''' <summary>
    ''' Concatenates bank, currency, factor, Valor and Campo_Livre with no padding, so each argument
    ''' must arrive at its fixed width. With widths 3, 1, 4, 10 and 25 the assembly is 43
    ''' characters, and it becomes 44 once the digit is inserted.
    ''' </summary>
    Public Function Codigo_Barras_BB(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Campo_Livre As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "001", True, 9)
            ' The trimmed digit from CN_DV goes after the fourth character, shifting the factor to
            ' start at position 6 and the free field to position 20. Mid takes at most 43
            ' characters from position 5, so anything past the 47th assembled character is
            ' dropped.
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_BB = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_BB = ""
        End Try

    End Function

    ''' <summary>
    ''' Fator_Vencimento and Valor must be the same values given to the barcode builder. The last 14
    ''' digits are rebuilt from them rather than read from positions 6-19 of Ds_CodBarras, so
    ''' differing inputs make the line disagree with the barcode.
    ''' </summary>
    Public Function Linha_Digitavel_BB(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            ' Mid returns a shorter or empty string instead of failing when Ds_CodBarras is short,
            ' so a truncated barcode yields a short line rather than reaching the Catch.
            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            'Quinta Parte a mesma do Codigo de Barras
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_BB = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_BB = ""
        End Try

    End Function
#End Region

#Region "Bradesco"
    ''' <summary>
    ''' Same assembly as the "001" builder, except that "237" is passed to CN_DV as the bank
    ''' argument; the free field is taken whole from Campo_Livre, with no internal digits computed
    ''' here.
    ''' </summary>
    Public Function Codigo_Barras_Bradesco(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Campo_Livre As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "237", True, 9)
            ' For a 43-character assembly, characters 1-4, then the digit, then characters 5-43
            ' give 44 characters.
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Bradesco = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Bradesco = ""
        End Try

    End Function

    ''' <summary>
    ''' Apart from statement order, the steps match the other generic line builders, so a change to
    ''' the field layout has to be repeated in each copy.
    ''' </summary>
    Public Function Linha_Digitavel_Bradesco(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String

        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            'Quinta Parte a mesma do Codigo de Barras
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_Bradesco = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Bradesco = ""
        End Try

    End Function

#End Region

#Region "Caixa"

    ''' <summary>
    ''' When X_Sigcb is True, an extra digit from CN_DV over Campo_Livre alone (False flag) is
    ''' appended after the free field, before the general digit. In that case Campo_Livre must be
    ''' one character shorter, 24 with the usual widths, for the barcode to stay at 44.
    ''' </summary>
    Public Function Codigo_Barras_Caixa(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Campo_Livre As String, X_Sigcb As Boolean) As String
        Try

            Dim sDsCodBarras As String
            Dim sNrDV As String
            Dim sNrCampoL As String

            sDsCodBarras = ""
            sNrDV = ""
            sNrCampoL = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre

            'Digito verificador Campo Livre ( Ajuste)
            If X_Sigcb Then
                ' This digit covers only Campo_Livre, not bank, currency, factor or value. It is
                ' computed before the general digit so that the general digit includes it.
                sNrCampoL = CN_DV(Campo_Livre, "104", False, 9)
                sDsCodBarras = sDsCodBarras & sNrCampoL
            End If

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "104", True, 9)
            ' With X_Sigcb False, the assembly is the same as in the plain builders.
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Caixa = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Caixa = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads the free field from the finished barcode, so a digit appended under X_Sigcb appears as
    ''' position 44, the last character of the third field, without special handling.
    ''' </summary>
    Public Function Linha_Digitavel_Caixa(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 5)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            'Quinta Parte a mesma do Codigo de Barras
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_Caixa = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Caixa = ""
        End Try

    End Function
#End Region

#Region "Banrisul"
    ''' <summary>
    ''' Here Campo_Livre excludes two trailing digits. A Modulo_10 digit, then a CN_DV digit over
    ''' Campo_Livre plus that digit (False flag, fourth argument 7), are appended before the general
    ''' digit. With widths 3, 1, 4 and 10, Campo_Livre must be 23 characters for a 44-character
    ''' result.
    ''' </summary>
    Public Function Codigo_Barras_Banrisul(Banco As String, Moeda As String, Dt_Vencimento As String, Valor As String, Campo_Livre As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String
            Dim sDs_Modulo_10 As String
            Dim sNrDV_Modulo_10 As String
            Dim sFatorValor As String

            sDsCodBarras = ""
            sNrDV = ""
            sDs_Modulo_10 = ""
            sNrDV_Modulo_10 = ""

            sFatorValor = ""

            sFatorValor = CalcularFatorVencimento(Dt_Vencimento)

            ' The two free-field digits are not in this string yet; they are appended only after
            ' the adjustment below has settled them.
            sDsCodBarras = Banco & Moeda & sFatorValor & Valor & Campo_Livre

            'Calculo de Modulo 10
            sDs_Modulo_10 = Modulo_10(Campo_Livre)

            'Digito verificador Campo Livre
            sNrDV_Modulo_10 = CN_DV(Campo_Livre & sDs_Modulo_10, "041", False, 7)

            'Rotina apenas para o Banrisul   
            If sNrDV_Modulo_10 = 1 Then
                ' When CN_DV returns 1, the Modulo_10 digit is raised by one and CN_DV is rerun
                ' over the changed text. Option Strict Off turns "4" + 1 into 5, stored as "5",
                ' and "9" + 1 into 10, stored as "10" and wrapped to "0". A non-numeric result
                ' from CN_DV would fail the conversion and end in the Catch.
                sDs_Modulo_10 = sDs_Modulo_10 + 1
                If sDs_Modulo_10 = "10" Then
                    sDs_Modulo_10 = "0"
                End If
                sNrDV_Modulo_10 = CN_DV(Campo_Livre & sDs_Modulo_10, "041", False, 7)

            End If

            ' This check also sees the result of the rerun above, so a first result of 1 whose
            ' rerun returns 10 is raised a second time. No check follows this block, so whatever
            ' the last rerun returns is used.
            If sNrDV_Modulo_10 = 10 Then
                sDs_Modulo_10 = sDs_Modulo_10 + 1
                If sDs_Modulo_10 = "10" Then
                    sDs_Modulo_10 = "0"
                End If
                sNrDV_Modulo_10 = CN_DV(Campo_Livre & sDs_Modulo_10, "041", False, 7)
            End If

            ' The adjusted Modulo_10 digit comes before the CN_DV digit, and both follow
            ' Campo_Livre. With a 23-character free field they become positions 43 and 44 once the
            ' general digit is inserted.
            sDsCodBarras = sDsCodBarras & sDs_Modulo_10
            sDsCodBarras = sDsCodBarras & sNrDV_Modulo_10

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "041", True, 9)
            ' The general digit is computed last so that it covers both appended free-field
            ' digits.
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Banrisul = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Banrisul = ""
        End Try

    End Function

    ''' <summary>
    ''' Builds the line partly from its own arguments and partly from the barcode. The first field
    ''' comes from Banco, Moeda, Ds_Produto, Ds_Sistema and Nr_Agencia. The second and third come
    ''' from barcode positions 26-40 and 43-44, with the literal "40" between them. The tail comes
    ''' from the barcode's fifth character, the factor and Valor.
    ''' </summary>
    Public Function Linha_Digitavel_Banrisul(Banco As String, Moeda As String, Dt_Vencimento As String, Valor As String, Ds_Produto As String, Ds_Sistema As String, Nr_Agencia As String, Nr_Cedente As String, Nr_Nosso_Numero As String, Ds_CodBarras As String) As String
        Try
            Dim sDsLinhaDigitavel As String
            Dim sLinhaDig As String
            Dim sCampo As String
            Dim sNrDV As String
            Dim sFatorValor As String

            '**************** Primeira parte da linha digitável
            'Linha digitável - Composição:
            ' Código do Banco - Código de Moeda - Identificador de Produto - Identificador do Sistema - Agência 
            sLinhaDig = Banco & Moeda & Ds_Produto & Ds_Sistema & Nr_Agencia

            'Criação da primeira parte da linha digitável - Juntando e calculando o DV da primeira parte

            sNrDV = DV_Linha_Digitavel(Mid(sLinhaDig, 1, 9))

            ' sLinhaDig is now 11 characters: 9 source characters, their digit, and the 10th
            ' source character, which opens the second field.
            sLinhaDig = Mid(sLinhaDig, 1, 9) & sNrDV & Mid(sLinhaDig, 10, 1)

            ' criar módulo 10 DV da segunda parte da linha digitável
            ' ---------------------------------------
            sCampo = Mid(Ds_CodBarras, 26, 7) & Mid(Ds_CodBarras, 33, 8) & "40" & Mid(Ds_CodBarras, 43, 2)

            ' The second field's digit covers that carried character plus the first 9 characters
            ' of sCampo, 10 characters in all.
            sNrDV = DV_Linha_Digitavel(Mid(sLinhaDig, 11, 1) & Mid(sCampo, 1, 9))

            ' sCampo grows from 19 characters (7 + 8 + 2 + 2) to 20. Characters 1-9 close field 2,
            ' the digit follows, and the old characters 10-19 move to positions 11-20 as the third
            ' field's body.
            sCampo = Mid(sCampo, 1, 9) & sNrDV & Mid(sCampo, 10, Len(sCampo))

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Criação da Terceira Parte da linha digitável
            ' DATAS
            ' Composição:
            ' Número DV do Código de Barras - Fator Vencimento - Valor Documento ( 15 campos )
            sFatorValor = ""
            sFatorValor = CalcularFatorVencimento(Dt_Vencimento)

            ' The tail starts with the barcode's fifth character, then the 4-character factor and
            ' Valor; the third field's digit over sCampo positions 11-20 is prepended to it next.
            sFatorValor = Mid(Ds_CodBarras, 5, 1) & sFatorValor
            sFatorValor = sFatorValor & Valor
            ' ---------------------------------------

            'Calculando módulo 10 da terceira parte da Linha Digitável ( NN + Fator vencimento + Valor do Documento )
            'Concatenando a terceira parte da linha digitável 
            sFatorValor = DV_Linha_Digitavel(Mid(sCampo, 11, Len(sCampo))) & sFatorValor

            'Concatenando as 3 partes da linha digitável
            sDsLinhaDigitavel = sLinhaDig & sCampo & sFatorValor

            'Formatando a linha digitável
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                ' The parts add to 11 + 20 + 16 = 47 digits: field 1 plus the carried character,
                ' sCampo with its digit, and then digit, barcode digit, factor and value.
                .Set(sDsLinhaDigitavel)
                sDsLinhaDigitavel = .ToString
            End With

            Linha_Digitavel_Banrisul = sDsLinhaDigitavel

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Banrisul = ""
        End Try

    End Function
#End Region

#Region "Itaú"
    ''' <summary>
    ''' The free field is built inline from Carteira, Nr_Nosso_Numero, Nr_Agencia and
    ''' Nr_Conta_Corrente, in that order, with nothing padded or computed between them. Any internal
    ''' digits must already be part of those arguments, and their combined length must fill the
    ''' free-field width, 25 with the usual widths.
    ''' </summary>
    Public Function Codigo_Barras_Itau(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Carteira As String, Nr_Nosso_Numero As String, Nr_Agencia As String, Nr_Conta_Corrente As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Carteira & Nr_Nosso_Numero & Nr_Agencia & Nr_Conta_Corrente

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "341", True, 9)
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Itau = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Itau = ""
        End Try

    End Function

    ''' <summary>
    ''' The split Mid calls rejoin into the same contiguous ranges as the other line builders
    ''' (20-24, 25-34 and 35-44), so the output matches theirs for the same barcode.
    ''' </summary>
    Public Function Linha_Digitavel_Itau(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 3) & Mid(Ds_CodBarras, 23, 2)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 6) & Mid(Ds_CodBarras, 31, 1) & Mid(Ds_CodBarras, 32, 3)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            'Quinta Parte a mesma do Codigo de Barras
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_Itau = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Itau = ""
        End Try

    End Function
#End Region

#Region "AutBank"
    ''' <summary>
    ''' The free-field order is Carteira, Nr_Nosso_Numero, Nr_Agencia, Nr_Conta_Corrente, as in the
    ''' preceding builder.
    ''' </summary>
    Public Function Codigo_Barras_AutBank(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Carteira As String, Nr_Nosso_Numero As String, Nr_Agencia As String, Nr_Conta_Corrente As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            ' The bank code for CN_DV comes from Banco, not a literal.
            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Carteira & Nr_Nosso_Numero & Nr_Agencia & Nr_Conta_Corrente

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, Banco, True, 9)
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_AutBank = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_AutBank = ""
        End Try

    End Function

    ''' <summary>
    ''' The field slicing is identical to the preceding line builder, split Mid calls included.
    ''' </summary>
    Public Function Linha_Digitavel_AutBank(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 3) & Mid(Ds_CodBarras, 23, 2)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 6) & Mid(Ds_CodBarras, 31, 1) & Mid(Ds_CodBarras, 32, 3)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            'Quinta Parte a mesma do Codigo de Barras
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_AutBank = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_AutBank = ""
        End Try

    End Function
#End Region

#Region "Daycoval"
    ''' <summary>
    ''' The free-field order differs from the two builders above: Nr_Agencia, Carteira,
    ''' codigoOperacao and then Nr_Nosso_Numero, with CN_DV again given Banco.
    ''' </summary>
    Public Function Codigo_Barras_Daycoval(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Carteira As String, Nr_Nosso_Numero As String, Nr_Agencia As String, codigoOperacao As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Nr_Agencia & Carteira & codigoOperacao & Nr_Nosso_Numero

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, Banco, True, 9)
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Daycoval = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Daycoval = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads positions 20-44 like the other generic builders, so the reordered free field needs no
    ''' change here.
    ''' </summary>
    Public Function Linha_Digitavel_Daycoval(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String) As String
        Try
            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String

            sNrCampo = Banco & Moeda & Mid(Ds_CodBarras, 20, 3) & Mid(Ds_CodBarras, 23, 2)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV
            'Segunda Parte
            sNrCampo = Mid(Ds_CodBarras, 25, 6) & Mid(Ds_CodBarras, 31, 1) & Mid(Ds_CodBarras, 32, 3)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV
            'Terceira Parte
            sNrCampo = Mid(Ds_CodBarras, 35, 10)
            sNrDV = DV_Linha_Digitavel(sNrCampo)
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            'Quinta Parte a mesma do Codigo de Barras
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Sexta Parte - Fator Vencimento + Nosso Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDig = sLinhaDig & sNrCampoL
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDig)
                sLinhaDig = .ToString
            End With

            Linha_Digitavel_Daycoval = sLinhaDig

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Daycoval = ""
        End Try

    End Function
#End Region

#Region "Uniprime"
    ''' <summary>
    ''' This builder pads. Valor is left-padded with zeros to 10, and Campo_Livre to 25 after every
    ''' "P" is replaced with "1", so "P123" becomes 21 zeros followed by 1123. PadLeft never
    ''' shortens, so a longer input passes through and pushes later positions. The general digit
    ''' comes from Modulo_9_Uniprime instead of CN_DV.
    ''' </summary>
    Public Function Codigo_Barras_Uniprime(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Campo_Livre As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco
            ' PadLeft(1) only changes an empty Moeda, turning it into "0"; a Nothing Moeda throws
            ' and ends in the Catch.
            sDsCodBarras = sDsCodBarras & Moeda.PadLeft(1, "0"c)
            sDsCodBarras = sDsCodBarras & CalcularFatorVencimento(Fator_Vencimento)
            sDsCodBarras = sDsCodBarras & Valor.PadLeft(10, "0"c)
            sDsCodBarras = sDsCodBarras & Campo_Livre.Replace("P", "1").PadLeft(25, "0"c)

            'Digito verificador Geral
            sNrDV = Modulo_9_Uniprime(sDsCodBarras)
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Uniprime = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Uniprime = ""
        End Try

    End Function

    ''' <summary>
    ''' Counts whole days from 7 Oct 1997 to dataVencimento, with no width check or wrap. 17 Oct
    ''' 1997 gives "10", dates before the base give a negative number with a minus sign, and dates
    ''' more than 9999 days out give five digits. TimeSpan.Days truncates toward zero, so a time of
    ''' day does not add a day.
    ''' </summary>
    Private Function RetornarFatorVencimento(dataVencimento As DateTime) As String
        Dim s_Data_base As Date
        Dim I_Fator_Vcto As Integer

        s_Data_base = New Date(1997, 10, 7)

        'Pego a diferença de dias entre as datas
        I_Fator_Vcto = (dataVencimento - s_Data_base).Days

        Return I_Fator_Vcto.ToString()
    End Function

    ''' <summary>
    ''' Substring(19, 25) is zero-based, so it takes barcode positions 20-44, the same free field
    ''' the Mid-based builders slice. Unlike Mid, it throws when Ds_CodBarras has fewer than 44
    ''' characters, so a short barcode returns "" through the Catch. The field digits come from
    ''' DV_Mod10_Uniprime rather than DV_Linha_Digitavel.
    ''' </summary>
    Public Function Linha_Digitavel_Uniprime(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Ds_CodBarras As String, Ds_ContaCorrente As String) As String

        Try

            Dim sNrCampo As String
            Dim sNrDV As String
            Dim sLinhaDig As String
            Dim sNrCampoL As String
            Dim sCampo5 As String
            Dim sCodigoBarras_Convenio As String
            Dim sLinhaDigitavel As String

            'Monto o código de barras do Convênio
            sCodigoBarras_Convenio = Ds_CodBarras.Substring(19, 25)

            'Primeiro Campo
            sNrCampo = Banco & Moeda & Mid(sCodigoBarras_Convenio, 1, 5)
            'Calculando DV do primeiro campo da linha digitavel
            sNrDV = DV_Mod10_Uniprime(sNrCampo)
            sLinhaDig = sNrCampo & sNrDV

            'Segundo Campo
            sNrCampo = Mid(sCodigoBarras_Convenio, 6, 10)
            'Calculando DV do segundo campo da linha digitavel padrao Mod-10
            sNrDV = DV_Mod10_Uniprime(sNrCampo)
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV

            'Terceiro Campo
            sNrCampo = Mid(sCodigoBarras_Convenio, 16, 10)
            'Calculando DV do terceiro campo da linha digitavel padrao Mod-10
            sNrDV = DV_Mod10_Uniprime(sNrCampo)
            'Quinta Parte a mesma do Codigo de Barras
            sCampo5 = Mid(Ds_CodBarras, 5, 1)
            ' The fourth group is again the barcode's fifth character, so the digit from
            ' Modulo_9_Uniprime reappears here unchanged.
            sLinhaDig = sLinhaDig & sNrCampo & sNrDV & sCampo5

            'Criando 6º Campo da Linha Digitavel - Fator de Vencimento + Valor
            sNrCampoL = CalcularFatorVencimento(Fator_Vencimento)
            sNrCampoL = sNrCampoL & Valor

            'Concatena
            sLinhaDigitavel = sLinhaDig & sNrCampoL

            'Máscara para formatar
            With New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
                .Set(sLinhaDigitavel)
                sLinhaDigitavel = .ToString
            End With

            Linha_Digitavel_Uniprime = sLinhaDigitavel

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Linha_Digitavel_Uniprime = ""
        End Try

    End Function

#End Region

#Region "Viacred"
    ''' <summary>
    ''' Same plain assembly as the first barcode builder, with "085" as the CN_DV bank argument.
    ''' </summary>
    Public Function Codigo_Barras_Viacred(Banco As String, Moeda As String, Fator_Vencimento As String, Valor As String, Campo_Livre As String) As String
        Try
            Dim sDsCodBarras As String
            Dim sNrDV As String

            sDsCodBarras = ""
            sNrDV = ""

            sDsCodBarras = Banco & Moeda & CalcularFatorVencimento(Fator_Vencimento) & Valor & Campo_Livre

            'Digito verificador Geral
            sNrDV = CN_DV(sDsCodBarras, "085", True, 9)
            sDsCodBarras = Mid(sDsCodBarras, 1, 4) & Trim(sNrDV) & Mid(sDsCodBarras, 5, 43)

            Codigo_Barras_Viacred = sDsCodBarras

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Codigo_Barras_Viacred = ""
        End Try

    End Function
#End Region

End Class
