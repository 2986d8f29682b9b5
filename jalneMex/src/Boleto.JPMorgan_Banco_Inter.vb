' Builds the bar code and formatted typed line of a boleto for JPMorgan and Banco Inter. For
' Inter, GerarDadosBancoInter reads agency and carteira from the slip recordset and due date and
' balance from the installment recordset. It joins these into a 25-digit key with ChaveBancoInter,
' builds the bar code around that key, then derives the line from the bar code, so the bar code
' must come first. The JPMorgan line is derived the same way from a bar code passed in. Each
' function logs an exception through Procedures.Trata_Erros and returns an empty string instead of
' throwing; GerarDadosBancoInter has no handler of its own.
Partial Public Class Boleto


#Region "JPMorgan"

    Public Function LinhaDigitavelJPM(ByVal Banco As String, ByVal Moeda As String, ByVal FatorVencimento As String, ByVal Valor As String, ByVal DsCodBarras As String) As String
        Dim retorno As String
        Try

            Dim Campo1 As String
            Dim DacCampo1 As String
            Dim Campo2 As String
            Dim DacCampo2 As String
            Dim Campo3 As String
            Dim DacCampo3 As String
            Dim DacCodBarras As String
            Dim Campo5 As String
            Dim FullLinha As String


            ' Field 1 is bank, currency, bar code positions 20 to 23 and a fixed 0 where position
            ' 24 would go, nine digits before its check digit; the Inter line takes all five
            ' positions instead.
            Campo1 = Banco & Moeda & Mid(DsCodBarras, 20, 4) & "0"
            DacCampo1 = DV_Linha_Digitavel(Campo1)
            Campo1 = Campo1 & DacCampo1

            Campo2 = Mid(DsCodBarras, 25, 10)
            ' Only field 2 takes its digit from the JPMorgan remittance service; fields 1 and 3
            ' use DV_Linha_Digitavel.
            DacCampo2 = Mivorio.Empresarial.Negocios.Exportacoes.Remessas.JPMORGAN.GeracaoRemessaJPMorganServico.GerarDVModulo10(Campo2)
            Campo2 = Campo2 & DacCampo2

            Campo3 = Mid(DsCodBarras, 35, 10)
            DacCampo3 = DV_Linha_Digitavel(Campo3)
            Campo3 = Campo3 & DacCampo3

            DacCodBarras = Mid(DsCodBarras, 5, 1)

            ' The factor is recomputed from the date and the value is appended as given, so the
            ' caller must pass the same date and value that built the bar code, or field 5
            ' disagrees with it.
            Campo5 = CalcularFatorVencimento(FatorVencimento)
            Campo5 = Campo5 & Valor

            FullLinha = Campo1 & Campo2 & Campo3 & DacCodBarras & Campo5

            ' The mask takes 47 digits grouped 5.5 5.6 5.6 1 14: fields 1 to 3 each split by a
            ' literal dot, then the check digit, then factor and value together.
            Dim maskedTextProvider As New System.ComponentModel.MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            maskedTextProvider.Set(FullLinha)
            FullLinha = maskedTextProvider.ToString()

            retorno = FullLinha

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            retorno = ""
        End Try
        Return retorno
    End Function

#End Region

#Region "Banco Inter"

    ''' <summary>
    ''' Only the current rows of both recordsets are read, so they must be positioned on the slip
    ''' and installment to use; the results come back through the ByRef arguments.
    ''' </summary>
    Private Sub GerarDadosBancoInter(ByRef Ds_CodBarras As String, ByRef Nr_CabNumerico As String, ByRef Nr_Nosso_Numero_DV As String, Cod_Convenio As String, Nr_Nosso_Numero As String, TbBoleto As ADODB.Recordset, TbParcelas As ADODB.Recordset)
        Dim Chave As String

        Chave = ChaveBancoInter(CStr(TbBoleto.Fields("NR_AGENCIA").Value),
                                CStr(TbBoleto.Fields("NR_CARTEIRA").Value),
                                Cod_Convenio,
                                Nr_Nosso_Numero)


        ' The balance is turned into cents padded to ten digits, so 123.45 becomes 12345 and then
        ' 0000012345; Format rounds the product, so binary fractions do not drop a cent.
        Ds_CodBarras = CodigoBarrasBancoInter(Format(CDbl(TbBoleto.Fields("NR_BANCO").Value), "000"),
                                              "9",
                                              CStr(TbParcelas.Fields("DT_VENCIMENTO").Value),
                                              Format(CDbl(TbParcelas.Fields("VL_SALDO").Value) * 100, "0000000000"),
                                              Chave)


        ' Built after the bar code, which it reads; date and value are formatted exactly as above
        ' so that field 5 matches the bar code.
        Nr_CabNumerico = LinhaDigitavelInter(Format(CDbl(TbBoleto.Fields("NR_BANCO").Value), "000"),
                                             "9",
                                             CStr(TbParcelas.Fields("DT_VENCIMENTO").Value),
                                             Format(CDbl(TbParcelas.Fields("VL_SALDO").Value) * 100, "0000000000"),
                                             Ds_CodBarras)

    End Sub

    Private Function CodigoBarrasBancoInter(ByVal Banco As String,
                                            ByVal Moeda As String,
                                            ByVal FatorVencimento As String,
                                            ByVal Valor As String,
                                            ByVal Chave As String) As String
        Try


            Dim DacCodBarras As String
            Dim DsCodBarras As String

            ' Starting from Nothing, the concatenation yields bank (3), currency (1), factor,
            ' value (10) and the 25-digit key, still without the check digit.
            DsCodBarras = DsCodBarras & Banco
            DsCodBarras = DsCodBarras & Moeda
            DsCodBarras = DsCodBarras & CalcularFatorVencimento(FatorVencimento)
            DsCodBarras = DsCodBarras & Valor
            DsCodBarras = DsCodBarras & Chave

            ' The digit goes in at index 4, the fifth position that both line methods read back;
            ' with a four-digit factor the key then spans positions 20 to 44.
            DacCodBarras = CN_DV(DsCodBarras, Banco, True, 9)
            DsCodBarras = DsCodBarras.Insert(4, DacCodBarras)


            Return DsCodBarras

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    Public Function ChaveBancoInter(ByVal numeroAgencia As String,
                                    ByVal numeroCarteira As String,
                                    ByVal codigoConvenio As String,
                                    ByVal numeroNossoNumero As String) As String
        Try
            Dim chv As New System.Text.StringBuilder

            ' Each part is zero-padded (agency 4, carteira 3, agreement 7, nosso número 11) for 25
            ' digits, so agency 12 gives 0012. Longer values are not cut, and non-numeric input
            ' makes CDbl throw, so the key comes back empty.
            chv.Append(Format(CDbl(numeroAgencia), "0000"))
            chv.Append(Format(CDbl(numeroCarteira), "000"))
            chv.Append(Format(CDbl(codigoConvenio), "0000000"))
            chv.Append(Format(CDbl(numeroNossoNumero), "00000000000"))

            Return chv.ToString

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    Private Function LinhaDigitavelInter(ByVal Banco As String,
                                         ByVal Moeda As String,
                                         ByVal FatorVencimento As String,
                                         ByVal Valor As String,
                                         ByVal DsCodBarras As String) As String
        Try
            Dim Campo1 As String
            Dim DacCampo1 As String
            Dim Campo2 As String
            Dim DacCampo2 As String
            Dim Campo3 As String
            Dim DacCampo3 As String
            Dim DacCodBarras As String
            Dim Campo5 As String
            Dim FullLinha As String


            Campo1 = Banco & Moeda & Mid(DsCodBarras, 20, 5)
            DacCampo1 = DV_Linha_Digitavel(Campo1)
            Campo1 = Campo1 & DacCampo1


            Campo2 = Mid(DsCodBarras, 25, 10)
            ' Field 2 takes its digit from the Inter remittance service's GerarDVModulo2.
            DacCampo2 = Mivorio.Empresarial.Negocios.Exportacoes.Remessas.GeracaoRemessaInterServico.GerarDVModulo2(Campo2)
            Campo2 = Campo2 & DacCampo2

            Campo3 = Mid(DsCodBarras, 35, 10)
            DacCampo3 = DV_Linha_Digitavel(Campo3)
            Campo3 = Campo3 & DacCampo3


            DacCodBarras = Mid(DsCodBarras, 5, 1)


            Campo5 = CalcularFatorVencimento((FatorVencimento))
            Campo5 = Campo5 & Valor

            FullLinha = Campo1 & Campo2 & Campo3 & DacCodBarras & Campo5

            Dim maskedTextProvider As New System.ComponentModel.MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            maskedTextProvider.Set(FullLinha)
            FullLinha = maskedTextProvider.ToString()

            Return FullLinha

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

#End Region

End Class
