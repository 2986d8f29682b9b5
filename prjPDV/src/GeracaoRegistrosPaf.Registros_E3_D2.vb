Imports System.IO
Imports prj_PDV.Procedures
Imports Mivorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class GeracaoRegistrosPaf

#Region "Atributos"

#End Region

    ''' <summary>
    ''' Writes at most one E3 record: printer serial, Ds_MFA_Adicional_ECF, type, brand and model,
    ''' then the chosen date and time.
    ''' </summary>
    Private Sub Gerar_Registros_E3()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - E3."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            ' Date.MinValue is passed as the default, which the 1900 checks below treat as no
            ' date.
            Dim dtEncontrada As Date = Funcoes.retornarValorConsulta(Of Date)($"SELECT HR_REDUCAO_Z FROM TBL_PDV_REDUCAO_Z WHERE CD_FILIAL = {Variaveis.Codigo_Filial} AND CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CONVERT(VARCHAR(10), DT_MOVIMENTO, 120) BETWEEN '{Format(CDate(_dataInicial), "yyyy-MM-dd")}' AND '{Format(CDate(_dataFinal), "yyyy-MM-dd")}'", Date.MinValue)
            Dim balancoPosição As Object = Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery($"SELECT CD_LANCAMENTO, HR_FINAL FROM TBL_PDV_DEMAIS_DOCUMENTOS WHERE CONVERT(VARCHAR(10), DT_FINAL, 120) BETWEEN '{Format(CDate(_dataInicial), "yyyy-MM-dd")}' AND '{Format(CDate(_dataFinal), "yyyy-MM-dd")}'")

            Dim hrFinalDemaisDocumentos As Date = Funcoes.retornarValorConsulta(Of Date)($"SELECT DT_CUPOM_FISCAL FROM TBL_PDV WHERE CD_FILIAL = {Variaveis.Codigo_Filial} AND CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) BETWEEN '{Format(CDate(_dataInicial), "yyyy-MM-dd")}' AND '{Format(CDate(_dataFinal), "yyyy-MM-dd")}'", Date.MinValue)

            ' With no row, ?. gives Nothing and CDate turns it into Date.MinValue, which the 1900
            ' checks below treat as no date.
            Dim hrFinalBalanco As Date = CDate(balancoPosição?.HR_FINAL)
            Dim codigoBalanco As Object = balancoPosição?.CD_LANCAMENTO

            Dim dataVerificao As String = String.Empty

            ' Priority for the record's date is the Z-reduction time, then the balance end time,
            ' then the fiscal coupon date. A value on or before 01/01/1900 counts as absent.
            If Trim(dtEncontrada) <> "" AndAlso dtEncontrada > CDate("01/01/1900") Then
                dataVerificao = dtEncontrada
            ElseIf Trim(hrFinalBalanco) <> "" AndAlso Trim(hrFinalBalanco) > CDate("01/01/1900") Then
                dataVerificao = hrFinalBalanco
            ElseIf Trim(hrFinalDemaisDocumentos) <> "" AndAlso Trim(hrFinalDemaisDocumentos) > CDate("01/01/1900") Then
                dataVerificao = hrFinalDemaisDocumentos
            End If

            If Trim(dataVerificao) <> "" Then
                If hrFinalBalanco > CDate("01/01/1900") Then

                    'Se a data for maior que a data do Fechamento do balanço entã define a data como a data do Fechamento do balanço
                    If (dataVerificao) > hrFinalBalanco Then
                        dataVerificao = hrFinalBalanco
                    End If

                    If hrFinalDemaisDocumentos > hrFinalBalanco Then
                        dataVerificao = hrFinalBalanco
                    End If
                ElseIf hrFinalDemaisDocumentos > CDate("01/01/1900") Then
                    If (dataVerificao) > hrFinalDemaisDocumentos Then
                        dataVerificao = hrFinalDemaisDocumentos
                    End If

                    If hrFinalBalanco > hrFinalDemaisDocumentos Then
                        dataVerificao = hrFinalDemaisDocumentos
                    End If
                End If
            End If

            ' Without a usable date no E3 record is written at all.
            If Trim(dataVerificao) = "" Then Return

            Dim existeEvidenciaDemaisDocumentos As Boolean = _evidenciasDemaisDocumentos.Any(Function(c) c = codigoBalanco)

            _arquivoPAF.Write("E3")
            _arquivoPAF.Write($"{Trim(_impressoraECF.Serie),-20}")
            _arquivoPAF.Write($"{Trim(Variaveis.Ds_MFA_Adicional_ECF),-1}")
            _arquivoPAF.Write($"{Trim(_impressoraECF.Tipo),-7}")
            _arquivoPAF.Write($"{Trim(Variaveis.Ds_Marca_ECF),-20}")
            If existeEvidenciaDemaisDocumentos Then
                ' With evidence, blanks in the model become "?" and the result is cut and padded
                ' to 20 with "?": "AB CD" gives "AB?CD" plus 15 "?".
                _arquivoPAF.Write(Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20).PadRight(20, "?"))
            Else
                _arquivoPAF.Write($"{Mid(Trim(_impressoraECF.Modelo), 1, 20),-20}")
            End If
            ' Separators are removed, leaving 8 digits for the date and, on the next line, 6 for
            ' the time.
            _arquivoPAF.Write(Replace(Format(CDate(dataVerificao), "yyyy-MM-dd"), "-", ""))
            _arquivoPAF.Write(Replace(Format(CDate(dataVerificao), "HH:mm:ss"), ":", ""))
            _arquivoPAF.Write(vbNewLine)
        Catch ex As Exception
            ' Closes the file on any failure, so later writes to _arquivoPAF throw. The exception
            ' is reported through Trata_Erros with this method's name and is not rethrown here.
            _arquivoPAF.Close()
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one D2 record per row of RetornarSqlPesquisaRegistroPAFD2, including the ECF fields
    ''' and the fields of the coupon the DAV was converted to.
    ''' </summary>
    Private Sub Gerar_Registros_D2()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
            ' Rows are late-bound and each field is looked up by name at runtime, so a missing
            ' column throws inside the loop and the catch skips the remaining records.
            For Each registro In Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD2())

                ' If this printer's code is in _evidenciasECFs, evidence holds for every record.
                ' Otherwise the DAV code must be in the coupon, budget or service-order list.
                Dim existeEvidenciaCupom As Boolean = (_evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse
                                                        _evidenciasCupom.Any(Function(c) c = registro.CD_DAV) OrElse
                                                        _evidenciasOrcamento.Any(Function(c) c = registro.CD_DAV) OrElse
                                                        _evidenciasOrdensServico.Any(Function(c) c = registro.CD_DAV))

                _arquivoPAF.Write("D2") '01 IDENTIFICADOR DO REGISTRO   (2 CARACTERES)
                ' CDbl needs TratarCpfCnpj to return digits only. Format left-pads to 14, so an
                ' 11-digit CPF gets three leading zeros.
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(_dadosFilial.NR_CPFCNPJ)), "00000000000000")) '02 CNPJ DA EMPRESA USUÁRIA (14 CARACTERES)

                ' A nonpositive NR_DAV_GERENCIAL leaves fields 03 to 05 blank. A positive one
                ' takes series, type and model from the record.
                If registro.NR_DAV_GERENCIAL <= 0 Then

                    '03 NUMERO DE SÉRIE DE FABRICAÇÃO DO ECF (20 CARACTERES)
                    _arquivoPAF.Write($"{Space(20),-20}")
                    _arquivoPAF.Write($"{Space(1),-1}") '04 NÚMERO DE ORDEM SEQUENCIAL DO ECF NO CONTRIBUITE (1 CARACTERE)
                    _arquivoPAF.Write($"{Space(7),-7}") '05 TIPO DO EQUIPAMENTO EMISSOR DE CUPOM FISCAL (7 CARACTERES)
                    _arquivoPAF.Write($"{Space(20),-20}")

                    'Se possui redução z no dia então preecherá kos 39 espaços vazios para fricar igual no espelho DAV
                    If existeEvidenciaCupom Then
                        ' ?. yields Nothing only when DS_MODELO_ECF is null, so an empty model
                        ' still takes this first branch.
                        If registro.DS_MODELO_ECF?.Trim IsNot Nothing Then
                            Dim modeloECF As String = String.Empty
                            modeloECF = Mid(Trim(registro.DS_MODELO_ECF?.Trim().Replace(" ", "?")), 1, 20)
                            _arquivoPAF.Write(modeloECF.PadRight(20, "?")) '06 DADOS DO MODELO DO EMISSOR DE CUPOM FISCAL CONFORME COMUNICADO N.º 01/06-CAT/SAT-SP – 08 DE AGOSTO DE 2006 (8+20 CARACTERES)
                        Else
                            ' A single blank padded with "?" gives 20 characters: one space and 19
                            ' "?".
                            _arquivoPAF.Write(Space(1).PadRight(20, "?")) '06 DADOS DO MODELO DO EMISSOR DE CUPOM FISCAL CONFORME COMUNICADO N.º 01/06-CAT/SAT-SP – 08 DE AGOSTO DE 2006 (8+20 CARACTERES)
                        End If
                    Else
                        If registro.DS_MODELO_ECF?.Trim IsNot Nothing Then
                            ' With a model on file, a positive coupon counter blanks the model
                            ' field. Otherwise the model is cut and padded to 20.
                            If CDbl(registro.NR_CONTADOR_CUPOM_FISCAL) > 0 Then
                                _arquivoPAF.Write($"{Space(20),-20}") '06 DADOS DO MODELO DO EMISSOR DE CUPOM FISCAL CONFORME COMUNICADO N.º 01/06-CAT/SAT-SP – 08 DE AGOSTO DE 2006 (8+20 CARACTERES)
                            Else
                                _arquivoPAF.Write($"{Mid(registro.DS_MODELO_ECF?.Trim, 1, 20),-20}") '06 DADOS DO MODELO DO EMISSOR DE CUPOM FISCAL CONFORME COMUNICADO N.º 01/06-CAT/SAT-SP – 08 DE AGOSTO DE 2006 (8+20 CARACTERES)
                            End If
                        Else
                            _arquivoPAF.Write($"{Space(20),-20}")
                        End If
                    End If

                    '07 NÚMERO DE FABRICAÇÃO DO CUPOM FISCAL (9 CARACTERES)
                    _arquivoPAF.Write(Format(CDbl(registro.NR_DAV_GERENCIAL), "000000000"))
                Else
                    '03 NUMERO DE SÉRIE DE FABRICAÇÃO DO ECF (20 CARACTERES)
                    _arquivoPAF.Write($"{Mid(If(registro.NR_SERIE, Space(20)), 1, 20),-20}")
                    _arquivoPAF.Write(Space(1)) '04 NÚMERO DE ORDEM SEQUENCIAL DO ECF NO CONTRIBUITE (1 CARACTERE)
                    ' If() turns a null value into blanks, Mid cuts to 7 and the -7 alignment
                    ' pads, so the field is always 7 wide. Series and model follow the same rule
                    ' at 20.
                    _arquivoPAF.Write($"{Mid(If(registro.DS_TIPO_ECF, Space(7)), 1, 7),-7}") '05 TIPO DO EQUIPAMENTO EMISSOR DE CUPOM FISCAL (7 CARACTERES)
                    _arquivoPAF.Write($"{Mid(If(registro.DS_MODELO, Space(20)), 1, 20),-20}") '06 DADOS DO MODELO DO EMISSOR DE CUPOM FISCAL CONFORME COMUNICADO N.º 01/06-CAT/SAT-SP – 08 DE AGOSTO DE 2006 (8+20 CARACTERES)

                    Dim v20ModeloECF = If(registro.DS_MODELO_ECF?.Trim, String.Empty)
                    ' Pads and then cuts, so the field is always exactly 20 wide. With evidence,
                    ' every blank, padding included, becomes "?": "AB CD" gives "AB?CD" plus 15
                    ' "?".
                    Dim modeloECFFormatado As String = Mid(v20ModeloECF.ToString().PadRight(20, " "), 1, 20)
                    If existeEvidenciaCupom Then
                        _arquivoPAF.Write(modeloECFFormatado.Replace(" ", "?"))
                    Else
                        _arquivoPAF.Write(modeloECFFormatado)
                    End If

                    '07 NÚMERO DE FABRICAÇÃO DO CUPOM FISCAL (9 CARACTERES)
                    _arquivoPAF.Write(Format(CDbl(registro.NR_DAV_GERENCIAL), "000000000"))
                End If

                '08 NÚMERO DO DAV  (13 CARACTERES)
                _arquivoPAF.Write(Format(CDbl(registro.CD_DAV), "0000000000000"))

                '09 DATA DE EMISSÃO (8 CARACTERES)
                _arquivoPAF.Write(Replace(Format(CDate(registro.DT_EMISSAO), "yyyy-MM-dd"), "-", ""))

                ' The match is case-insensitive: any DS_DAV containing ORCAMENTO is a budget, and
                ' every other text, empty included, is written as ORDEMSERVICO.
                If (registro.DS_DAV.ToString().ToUpper().IndexOf("ORCAMENTO") >= 0) Then '10 SE DAV é ORCAMENTO ENTAO "ORCAMENTO" CASO CONTRARIO "ORDEM SERVICO" (30 CARACTERES)
                    _arquivoPAF.Write($"{Mid("ORCAMENTO", 1, 30),-30}")
                Else
                    _arquivoPAF.Write($"{Mid("ORDEMSERVICO", 1, 30),-30}")
                End If

                '11 VALOR TOTAL DE CADA DAV (DESCONTOS SOBRE O VALOR DO ITEM DO DAV ARREDONDAMENTO) (15 CARACTERES)
                _arquivoPAF.Write(Replace(Format(CDbl(registro.VL_TOTAL_CUPOM) - CDbl(registro.VL_DESCONTO) + CDbl(registro.VL_ACRESCIMO_ITENS), "#000000.00"), ",", ""))

                ' A zero coupon number writes zeros in both coupon fields, 9 and 3 digits.
                If registro.NR_CUPOM_FISCAL = 0 Then
                    _arquivoPAF.Write("000000000") '12 DADOS DO CUPOM FISCAL AO QUAL O DAV FOI CONVERTIDO (9 CARACTERES) CASO NÃO EXISTA VIRAR ZERO
                    _arquivoPAF.Write("000") '13 DADOS DO CUPOM FISCAL AO QUAL O DAV FOI CONVERTIDO (3 CARACTERES) CASO NÃO EXISTA VIRAR ZERO
                Else
                    _arquivoPAF.Write(Format(CDbl(registro.NR_CUPOM_FISCAL), "000000000")) '12 DADOS DO CUPOM FISCAL AO QUAL O DAV FOI CONVERTIDO (9 CARACTERES) CASO NÃO EXISTA VIRAR ZERO
                    ' Only reached when NR_CUPOM_FISCAL is nonzero. The 3 digits come from the
                    ' terminal's Nr_Caixa_ECF, not the record, and an empty value writes 000. "7"
                    ' becomes 007, and Format does not cut values above 999.
                    _arquivoPAF.Write(Format(If(registro.NR_CUPOM_FISCAL > 0, CDbl(If(String.IsNullOrEmpty(Variaveis.Nr_Caixa_ECF), 0, Variaveis.Nr_Caixa_ECF)), 0), "000")) '13 DADOS DO CUPOM FISCAL AO QUAL O DAV FOI CONVERTIDO (3 CARACTERES) CASO NÃO EXISTA VIRAR ZERO
                End If

                _arquivoPAF.Write($"{Mid(If(registro.DS_ENTIDADE, Space(40)), 1, 40),-40}") '14 NOME DO CLIENTE DESTINATÁRIO (40 CARACTERES)
                _arquivoPAF.Write($"{Mid(TratarCpfCnpj(registro.NR_CPFCNPJ_ENTIDADE), 1, 14),-14}") '14 CPF/CNPJ DO CLIENTE DESTINATÁRIO (14 CARACTERES)

                ' vbNewLine is CR+LF, which ends each record.
                _arquivoPAF.Write(vbNewLine) 'FINALIZAR REGISTRO
            Next

        Catch ex As Exception
            _arquivoPAF.Close()
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same rows as Gerar_Registros_D2 in the shorter layout, without ECF or coupon fields.
    ''' </summary>
    Private Sub Gerar_Registros_D2_Versao_200()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
            For Each registro In Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD2())

                _arquivoPAF.Write("D2") '01 IDENTIFICADOR DO REGISTRO   (2 CARACTERES)
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(_dadosFilial.NR_CPFCNPJ)), "00000000000000")) '02 CNPJ DA EMPRESA USUÁRIA (14 CARACTERES)
                _arquivoPAF.Write(Format(CDbl(registro.CD_DAV), "0000000000000")) '03 NÚMERO DO DAV  (13 CARACTERES)
                _arquivoPAF.Write(Replace(Format(CDate(registro.DT_EMISSAO), "yyyy-MM-dd"), "-", "")) '04 DATA DE EMISSÃO (8 CARACTERES)

                If (registro.DS_DAV.ToString().ToUpper().IndexOf("ORCAMENTO") >= 0) Then '05 SE DAV é ORCAMENTO ENTAO "ORCAMENTO" CASO CONTRARIO "ORDEM SERVICO" (30 CARACTERES)
                    _arquivoPAF.Write($"{Mid("ORCAMENTO", 1, 30),-30}")
                Else
                    _arquivoPAF.Write($"{Mid("ORDEMSERVICO", 1, 30),-30}")
                End If
                ' The total is VL_TOTAL_CUPOM − VL_DESCONTO + VL_ACRESCIMO_ITENS. With a comma
                ' decimal separator, removing it leaves the cents as the last two digits: 1234.5
                ' becomes 00123450.
                _arquivoPAF.Write(Replace(Format(CDbl(registro.VL_TOTAL_CUPOM) - CDbl(registro.VL_DESCONTO) + CDbl(registro.VL_ACRESCIMO_ITENS), "#000000.00"), ",", "")) '06 VALOR TOTAL DE CADA DAV (DESCONTOS SOBRE O VALOR DO ITEM DO DAV ARREDONDAMENTO) (15 CARACTERES)

                If String.IsNullOrEmpty(registro.DS_ENTIDADE) Then
                    ' A null or empty customer name is written as 40 zeros, not blanks, and
                    ' DS_ENTIDADE on the record itself is overwritten.
                    registro.DS_ENTIDADE = If(registro.DS_ENTIDADE, String.Empty).ToString().PadLeft(40, "0")
                End If

                _arquivoPAF.Write($"{Mid(If(registro.DS_ENTIDADE, Space(40)), 1, 40),-40}") '07 NOME DO CLIENTE DESTINATÁRIO (40 CARACTERES)
                _arquivoPAF.Write($"{Mid(TratarCpfCnpj(registro.NR_CPFCNPJ_ENTIDADE), 1, 14),-14}") '07 CPF/CNPJ DO CLIENTE DESTINATÁRIO (14 CARACTERES)

                _arquivoPAF.Write(vbNewLine) 'FINALIZAR REGISTRO
            Next

        Catch ex As Exception
            _arquivoPAF.Close()
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
