Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels.PDV
Imports Mivorio.Empresarial.Design.ViewModels
Imports System.Windows.Forms
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Bibliotecas


Partial Public Class GeracaoRegistrosPaf

#Region "Campos"

#End Region

    ''' <summary>
    ''' Writes one R04 line per coupon row returned by the query. Fields are appended back to back
    ''' with no separators, so their order and widths define the layout.
    ''' </summary>
    Private Sub Gerar_Registros_R04()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R04."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

        Try
            Dim sqlR04 As String = RetornarSqlPesquisaRegistroPAFR04()
            ' The rows are late-bound objects, so every column below is resolved at run time. A
            ' missing column or a failed cast goes to the Catch block.
            Dim dadosR04 As List(Of Object) = CType(RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(sqlR04), List(Of Object))

            For Each dadosR04Linha In dadosR04
                ' Turns on the alternate model field when this printer or this coupon number
                ' appears in the evidence lists.
                Dim eviCaixa = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasCupom.Any(Function(x) x = dadosR04Linha.NR_CUPOM_FISCAL)

                ' The amounts below drop the "," separator, which assumes the current culture uses
                ' a comma for decimals. For example, 1234.5 gives "000000001234,50", which is
                ' written as "00000000123450", 12 integer plus 2 decimal digits.
                _arquivoPAF.Write("R04")
                ' Número de Fabricação do ECF
                _arquivoPAF.Write(String.Format("{0,-20}", Mid(_impressoraECF.Serie, 1, 20)))
                ' Algumas impressoras possuem o Registro Adicional de 1 Byte, entre o número de série e o modelo da impressoras
                _arquivoPAF.Write(String.Format("{0,-1}", Mid(Ds_MFA_Adicional_ECF, 1, 1)))

                If eviCaixa Then
                    ' Spaces become "?" before trimming, so outer spaces stay as "?". For example,
                    ' "MP 4000" becomes "MP?4000" followed by 13 more "?" to fill 20 characters.
                    _arquivoPAF.Write(Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20).PadRight(20, "?"c))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                ' A non-numeric user number is written as "01". A numeric one is padded to two
                ' digits, so "3" becomes "03".
                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01")) ' Número de Caixa 
                _arquivoPAF.Write(Format(CDbl(dadosR04Linha.NR_CONTADOR_CUPOM_FISCAL), "000000000"))
                _arquivoPAF.Write(Format(CDbl(dadosR04Linha.NR_CUPOM_FISCAL), "000000000"))

                ' Data fim do cupom
                _arquivoPAF.Write(Replace(Format(CDate(dadosR04Linha.DT_CUPOM_FISCAL), "yyyy-MM-dd"), "-", ""))

                'Valor Total Acumulado do Cupom Fiscal Recebido com a Aplicação dos Descontos e Acréscimos no Subtotal Inclusive as Negativas com a máscara 9(12)V99
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR04Linha.SubTotalReal), "#000000000000.00"), ",", ""))

                'Valor Acumulado de Descontos no Cupom a Valor Constante com a mascara 9(11)V99
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR04Linha.VL_DESCONTO), "#00000000000.00"), ",", ""))

                'Valor Acumulado de Descontos no Cupom com A-Valor Acumulados com a mascara 9(11)V99
                _arquivoPAF.Write("V")

                'Valor Acumulado de Acréscimos no Cupom a Valor Constante com a mascara 9(11)V99
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR04Linha.VL_ACRESCIMO), "#00000000000.00"), ",", ""))

                'Valor Acumulado de Acréscimos no Cupom com A-Valor Acumulados com a mascara 9(11)V99
                _arquivoPAF.Write("V")

                'Valor Total Acumulado de Cancelamentos de Itens Mais o Valor Total Acumulado do Cupom Fiscal Com a Máscara 9(12)V99
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR04Linha.TotalReal), "#000000000000.00"), ",", ""))

                'Indicador de Cupom Cancelado
                _arquivoPAF.Write(If(dadosR04Linha.CD_STATUS = 4, "S", "N"))

                'Opção de cancelamento mais recente do Subtotal (Desconto; Acréscimo ou Nada).
                _arquivoPAF.Write("0000000000000")
                ' A discount wins over a surcharge when both are positive. With neither, a single
                ' space is written.
                _arquivoPAF.Write(If(CDbl(dadosR04Linha.VL_DESCONTO) > 0.0, "D", If(CDbl(dadosR04Linha.VL_ACRESCIMO) > 0.0, "A", Space(1))))

                'Nome ou Razão Social da Entidade
                _arquivoPAF.Write(String.Format("{0,-40}", Mid(CStr(dadosR04Linha.DS_ENTIDADE), 1, 40)))

                'CPF/CNPJ do Cliente
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(CStr(dadosR04Linha?.NR_CPFCNPJ_ENTIDADE))), "00000000000000"))

                ' Every record ends with CR LF.
                _arquivoPAF.Write(Chr(13) & Chr(10))

            Next

        Catch ex As Exception
            ' Closing the writer flushes what was already written. The remaining rows are skipped
            ' and the error is reported with the method name.
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes one R05 line per coupon item row.
    ''' </summary>
    Private Sub Gerar_Registros_R05()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R05."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

        Try
            Dim sqlR05 As String = RetornarSqlPesquisaRegistroPAFR05()
            Dim dadosR05 = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(sqlR05)

            For Each dadosR05Linha In dadosR05
                ' Adds the item number to the evidence checks used in R04.
                Dim eviCaixa As Boolean = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasCupom.Any(Function(x) x = dadosR05Linha.NR_CUPOM_FISCAL) OrElse _evidenciasItensCupom.Any(Function(x) x = dadosR05Linha.CD_ITEM)


                _arquivoPAF.Write("R05")
                ' Número de Fabricação do ECF
                _arquivoPAF.Write(String.Format("{0,-20}", Mid(_impressoraECF.Serie, 1, 20)))

                ' Algumas impressoras possuem o Registro Adicional de 1 Byte, entre o número de série e o modelo da impressoras
                _arquivoPAF.Write(String.Format("{0,-1}", Mid(Ds_MFA_Adicional_ECF, 1, 1)))

                If eviCaixa Then
                    _arquivoPAF.Write(Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20).PadRight(20, "?"c))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01")) ' Número de Caixa'Número do Usuário Atual do PAF-ECF
                ' Here the coupon number comes before the counter, the reverse of the R04 order.
                _arquivoPAF.Write(Format(CDbl(dadosR05Linha.NR_CUPOM_FISCAL), "000000000"))
                _arquivoPAF.Write(Format(CDbl(dadosR05Linha.NR_CONTADOR_CUPOM_FISCAL), "000000000")) ' Número do COO no Momento da Inclusão no Cupom Fiscal
                _arquivoPAF.Write(Format(CDbl(dadosR05Linha.CD_ITEM), "000")) ' Número Seqüencial do Item no Cupom Fiscal
                _arquivoPAF.Write(Format(CDbl(dadosR05Linha.CD_MATERIAL), "00000000000000")) 'Código do Produto ou Serviço do Item
                _arquivoPAF.Write(String.Format("{0,-100}", Mid(CStr(dadosR05Linha.DS_MATERIAL), 1, 100))) 'Descrição do Produto ou Serviço
                'Quantidade do Item na data e hora da emissão com a máscara 9(3)V999
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.NR_QUANTIDADE), "0000.000"), ",", ""))
                _arquivoPAF.Write(String.Format("{0,-3}", Mid(CStr(dadosR05Linha.DS_UNIDADE), 1, 3))) ' Carecteres da Unidade de Medida do Produto

                'Valor Unitário do materia/serviço na data e hora da emissão com a máscara 9(6)V99
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.VL_UNITARIO), "#000000.00"), ",", ""))

                _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.VL_DESCONTO_ITEM), "#000000.00"), ",", ""))
                _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.VL_ACRESCIMO_ITEM), "#000000.00"), ",", ""))
                ' Minus signs are removed, so a negative net total is written as its absolute
                ' value in 14 digits.
                _arquivoPAF.Write(Replace(Replace(Format(CDbl(dadosR05Linha.VALOR_TOTAL_LIQUIDO_ITEM), "#000000000000.00"), ",", ""), "-", ""))
                ' Identificação da Situação Tributária/Aliquota do Item
                Select Case dadosR05Linha.NR_SITTRIBUTARIA_ECF
                    ' Every tax code written is 7 characters wide. The literal codes are padded
                    ' with trailing spaces.
                    Case "I"
                        _arquivoPAF.Write(If(CBool(dadosR05Linha.X_SERVICO), "IS1    ", "I1     "))
                    Case "N"
                        _arquivoPAF.Write(If(CBool(dadosR05Linha.X_SERVICO), "NS1    ", "N1     "))
                    Case "F"
                        _arquivoPAF.Write(If(CBool(dadosR05Linha.X_SERVICO), "FS1    ", "F1     "))
                    Case "T"
                        If CBool(dadosR05Linha.X_SERVICO) Then ' SE FOR SERVICO
                            ' For example, item code 1 with a 5% rate gives "0" & "1" & "S" &
                            ' "0500", which is "01S0500". The width stays at 7 only while the item
                            ' code is one digit.
                            _arquivoPAF.Write("0" & dadosR05Linha.CD_ITEM_ALIQUOTA_ISS & "S" & Replace(Format(dadosR05Linha.AL_ISS, "0#.00"), ",", ""))
                        Else ' SE FOR PRODUTO ETC
                            _arquivoPAF.Write("0" & dadosR05Linha.CD_ITEM_ALIQUOTA_ICMS & "T" & Replace(Format(dadosR05Linha.AL_ICMS, "0#.00"), ",", ""))
                        End If
                End Select

                'Indicador de Cancelamento do Item
                _arquivoPAF.Write(If(CBool(dadosR05Linha.X_CANCELADO) OrElse dadosR05Linha.CD_STATUS = 4, "S", "N"))

                If CBool(dadosR05Linha.X_CANCELADO) Then
                    ' The cancelled quantity has the same 7 digits, 3 of them decimals, as the quantity.
                    _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.NR_QUANTIDADE), "0000.000"), ",", "")) ' Quantidade Cancelada
                    _arquivoPAF.Write(Replace(Format(CDbl(dadosR05Linha.VL_TOTAL), "#00000000000.00"), ",", "")) ' Valor Cancelado
                Else
                    ' Items that are not cancelled get zeroed fields of the same widths, 7 and 13
                    ' digits.
                    _arquivoPAF.Write("0000000")
                    _arquivoPAF.Write("0000000000000")
                End If

                ' The cancelled surcharge is formatted as a 13-digit whole number, so any cents
                ' are rounded away.
                _arquivoPAF.Write(If(CBool(dadosR05Linha.X_ACRESCIMO_CANCELADO), Replace(Format(CDbl(dadosR05Linha.VL_ACRESCIMO), "0000000000000"), ",", ""), "0000000000000"))

                'Indicador do tipo de origem da quantidade de casas decimais do item: A-Usuário de Documento e T-Usuário de Terminal
                _arquivoPAF.Write("A")

                'Indicador de produção Próprio ou de Terceiro
                _arquivoPAF.Write(If(dadosR05Linha.CD_TIPO_ITEM = 0 OrElse dadosR05Linha.CD_TIPO_ITEM = 99, "T", "P"))

                'Tipo de Desconto ou Acréscimo no Item 
                _arquivoPAF.Write("3")

                'Valor do Desconto ou Acréscimo 
                _arquivoPAF.Write("2")

                _arquivoPAF.Write(Chr(13) & Chr(10))
            Next

        Catch ex As Exception
            ' Same handling as R04: the file is closed, the remaining items are skipped and the
            ' error is reported.
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Exit Sub
        End Try
    End Sub

End Class
