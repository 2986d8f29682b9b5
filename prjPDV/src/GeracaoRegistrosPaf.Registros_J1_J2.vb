' Writes the J1 (one line per document) and J2 (one line per item) records of the PAF file by
' running a query for each and appending a fixed-width line to _arquivoPAF for each returned row.
' Numbers are zero-padded and their decimal comma is removed, text is cut and space-padded to
' fixed widths, and each line ends with a document-type code. The padding character of that code
' marks evidence, which is found by matching codes from the shared _evidencias lists against the
' current ECF or the row's Codigo. On any exception both generators close _arquivoPAF and report
' through Trata_Erros instead of rethrowing. TratarCpfCnpj supplies the digits-only strings that
' CDbl needs.
Imports System.ComponentModel
Imports System.Text
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.PDV
Imports Resources

Partial Public Class GeracaoRegistrosPaf

#Region "J1"
    ''' <summary>
    ''' Updates the status labels before the query runs, so the user sees which record is being
    ''' searched while the rows are fetched.
    ''' </summary>
    Private Sub Gerar_Registros_J1()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Pesquisando Registros - J1."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            ' Registro is late-bound, so each member used below must match a column name returned
            ' by the J1 query, or the access throws at run time.
            For Each Registro In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFJ1)
                ' If the current ECF code is in _evidenciasECFs, this is true for every row;
                ' otherwise it depends on the row's Codigo being in either note list.
                Dim possuiEvidencia = (From x As Integer In _evidenciasECFs
                        Where x = _impressoraECF.Codigo).Any() OrElse (From x As Integer In _evidenciasNotas
                        Where x = Registro.Codigo).Any() OrElse (From x As Integer In _evidenciasOutrasNotas
                                                                 Where x = Registro.Codigo).Any()

                _arquivoPAF.Write("J1")
                ' Punctuation is stripped so CDbl can parse the value. For example,
                ' "12.345.678/0001-90" becomes 12345678000190, and an empty value becomes "0",
                ' which is written as 14 zeros.
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(Registro.NR_CPFCNPJ_Emissor)), "00000000000000"))
                ' Produces yyyyMMdd by removing the dashes.
                _arquivoPAF.Write(Replace(Format(CDate(Registro.Data_Emissao), "yyyy-MM-dd"), "-", ""))
                ' Gives 12 integer digits plus 2 decimals. For example, 1234.5 is formatted as
                ' "000000001234,50" and written as "00000000123450". The Replace removes the
                ' separator only when the culture's decimal separator is a comma.
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Total), "#000000000000.00"), ",", ""))
                ' Discount and surcharge fields have 11 integer digits, so they are 13 characters
                ' once the comma is removed.
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Desconto), "#00000000000.00"), ",", ""))
                ' The type indicator is written only when the discount is positive; otherwise a
                ' single space keeps the column width.
                _arquivoPAF.Write(String.Format("{0,-1}", If(CDbl(Registro.Valor_Desconto) > 0, Mid(Registro.Indicador_Tipo_Desconto, 1, 1), Space(1))))
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Acrescimo), "#00000000000.00"), ",", ""))
                _arquivoPAF.Write(String.Format("{0,-1}", If(CDbl(Registro.Valor_Acrescimo) > 0, Mid(Registro.Indicador_Tipo_Acrescimo, 1, 1), Space(1))))
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Total_Cupom_Fiscal), "#000000000000.00"), ",", ""))

                ' A cancellation indicator of 4 is written as "S", 2 is written as "N", and any
                ' other value is left blank.
                If CDbl(Registro.Indicador_Cancelamento) = 4 Then
                    _arquivoPAF.Write(String.Format("{0,-1}", "S"))
                Else
                    If CDbl(Registro.Indicador_Cancelamento) = 2 Then
                        _arquivoPAF.Write(String.Format("{0,-1}", "N"))
                    Else
                        _arquivoPAF.Write(Space(1))
                    End If
                End If

                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Cancelamento_Acrescimo_SubTotal), "#00000000000.00"), ",", ""))
                ' This flag is also written only when Valor_Desconto is positive, and otherwise is
                ' a blank.
                _arquivoPAF.Write(String.Format("{0,-1}", If(CDbl(Registro.Valor_Desconto) > 0, Mid(Registro.Indicador_DescontoAcrescimo, 1, 1), Space(1))))
                ' Mid cuts the name to 40 characters and the format pads it on the right to
                ' exactly 40.
                _arquivoPAF.Write(String.Format("{0,-40}", Mid(Registro.Ds_Cliente, 1, 40)))
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(Registro.NR_CPFCNPJ_Cliente)), "00000000000000"))
                ' A null note number from the database becomes ten zeros.
                _arquivoPAF.Write(If(Not IsDBNull(Registro.Nr_Nota), Format(CDbl(Registro.Nr_Nota), "0000000000"), "0000000000"))
                ' A missing series is written as one space padded to 3.
                _arquivoPAF.Write(String.Format("{0,-3}", If(Not Registro.Serie_Nota Is Nothing, Mid(Registro.Serie_Nota, 1, 3), Space(1))))
                ' The two-argument If returns the key unless it is Nothing, in which case 44 zeros
                ' are written.
                _arquivoPAF.Write(If(Registro.Nr_Chave_Nota, "".PadRight(44, "0"c)))

                ' The document type maps 1 to 1, 55 to 2 and 65 to 3; any other type stays 0.
                Dim TipoDoctoFiscal = 0
                If CDbl(Registro.Tipo_Documento) = 1 Then 'Nota Fiscal
                    TipoDoctoFiscal = 1
                ElseIf CDbl(Registro.Tipo_Documento) = 55 Then 'NFE
                    TipoDoctoFiscal = 2
                ElseIf CDbl(Registro.Tipo_Documento) = 65 Then 'NFCe
                    TipoDoctoFiscal = 3
                End If

                ' Writes a two-character field made of the digit plus "?" when evidence was found,
                ' otherwise a space. For example, type 55 with evidence is written as "2?".
                _arquivoPAF.Write(TipoDoctoFiscal.ToString.PadRight(2, If(possuiEvidencia, "?"c, " "c)))
                _arquivoPAF.Write(vbCrLf)
            Next
        Catch ex As Exception
            ' Closing here keeps the partial file from staying open after the error is reported.
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

#End Region

#Region "J2"
    ''' <summary>
    ''' Writes item rows; the evidence test also covers the item lists, so a flagged item marks only
    ''' its own line.
    ''' </summary>
    Private Sub Gerar_Registros_J2()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Pesquisando Registros - J2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            For Each Registro In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFJ2)
                Dim possuiEvidencia = (From x As Integer In _evidenciasECFs
                        Where x = _impressoraECF.Codigo).Any() OrElse (From x As Integer In _evidenciasNotas
                        Where x = Registro.Codigo).Any() OrElse (From x As Integer In _evidenciasItensNotas
                        Where x = Registro.Codigo).Any() OrElse (From x As Integer In _evidenciasItensOutrasNotas
                                                                 Where x = Registro.Codigo).Any()

                _arquivoPAF.Write("J2") 'TIPO DO REGISTRO
                _arquivoPAF.Write(Format(CDbl(TratarCpfCnpj(Registro.NR_CPFCNPJ_Emissor)), "00000000000000")) 'CNPJ DO ESTABELECIMENTO USUARIO DA ECF
                _arquivoPAF.Write(Replace(Format(CDate(Registro.Data_Emissao), "yyyy-MM-dd"), "-", "")) 'DATA DA EMISSAO
                _arquivoPAF.Write(Format(CDbl(Registro.Nr_Item), "000")) 'NUMERO DO ITEM
                _arquivoPAF.Write(String.Format("{0,-14}", Mid(Registro.Codigo_Produto_Servico, 1, 14))) 'CODIGO INTERNO DO ITEM
                _arquivoPAF.Write(String.Format("{0,-100}", Mid(Replace(Registro.Descricao_Produto_Servico, vbTab, ""), 1, 100))) 'DESCRICAO
                ' Rounds to the item's decimal count, strips any separator and left-pads to 7. For
                ' example, 2.25 with 2 decimals becomes "225" and is written as "0000225".
                _arquivoPAF.Write(Math.Round(Registro.NR_QUANTIDADE, Registro.Quantidade_Casas_Decimais).ToString.Replace(".", "").Replace(",", "").PadLeft(7, "0"c)) 'QUANTIDADE
                _arquivoPAF.Write(String.Format("{0,-3}", Mid(Registro.Ds_Unidade_Medida, 1, 3))) 'UNIDADE DE MEDIDA
                ' Unit, discount and surcharge values have 6 integer digits plus 2 decimals, so
                ' each field is 8 characters.
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Unitario), "#000000.00"), ",", "")) 'VALOR UNITÁRIO
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Desconto_Item), "#000000.00"), ",", "")) 'VALOR DO DESCONTO SOBRE O ITEM
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Acrescimo_Item), "#000000.00"), ",", "")) 'VALOR DO ACRÉSCIMO DO ITEM
                _arquivoPAF.Write(Replace(Format(CDbl(Registro.Valor_Total_Liquido), "#000000000000.00"), ",", "")) 'VALOR LÍQUIDO DO ITEM OU VALOR TOTAL DO ITEM

                ' Service items use the ISS totalizer number, padded to 2; other items use the
                ' ICMS number. A missing number falls back to "1".
                Dim numeroSequencialICMS As Object = Nothing
                If Registro.X_SERVICO Then
                    numeroSequencialICMS = If(Registro.NumeroSequencialTotalizadorIss, Registro.NumeroSequencialTotalizadorIss.ToString.PadLeft(2, "0"c), "1")
                Else
                    numeroSequencialICMS = If(Registro.NumeroSequencialTotalizadorIcms, Registro.NumeroSequencialTotalizadorIcms.ToString, "1")
                End If

                ' The I, N and F codes are written as the letter, "S" for services, and the
                ' sequence, padded to 7, e.g. "IS01   ". Any other situation is written as a
                ' 2-digit sequence, "S" or "T", and the rate. For example, sequence "1" with a
                ' rate of 18 gives "01T1800".
                Select Case Registro.Situacao_Tributaria
                    Case "I" : _arquivoPAF.Write(String.Format("I{0}{1}", If(Registro.X_SERVICO, "S", ""), numeroSequencialICMS).PadRight(7, " "c))
                    Case "N" : _arquivoPAF.Write(String.Format("N{0}{1}", If(Registro.X_SERVICO, "S", ""), numeroSequencialICMS).PadRight(7, " "c))
                    Case "F" : _arquivoPAF.Write(String.Format("F{0}{1}", If(Registro.X_SERVICO, "S", ""), numeroSequencialICMS).PadRight(7, " "c))
                    Case Else : _arquivoPAF.Write(String.Format("{0}{1}{2}", numeroSequencialICMS.PadLeft(2, "0"), If(Registro.X_SERVICO, "S", "T"), Replace(Format(Registro.Aliquota_ICMS, "0#.00"), ",", "")))
                End Select

                ' The two decimal counts are written as one digit each.
                _arquivoPAF.Write(Format(CDbl(Registro.Quantidade_Casas_Decimais), "0")) 'numero de decimais quantidade
                _arquivoPAF.Write(Format(CDbl(Registro.Quantidade_Casas_Decimais_Valor_Unitario), "0")) 'numero de decimais valor unitario
                ' A null note number is written as ten zeros.
                _arquivoPAF.Write(If(Registro.numeroNota, Format(CDbl(Registro.numeroNota), "0000000000"), "0000000000")) 'numero nota
                ' A missing series falls back to three spaces before being cut to 3.
                _arquivoPAF.Write(String.Format("{0,-3}", Mid(If(Registro.Serie, Space(3)), 1, 3))) 'serie nota
                _arquivoPAF.Write(If(Registro.Nr_Chave, "".PadRight(44, "0"c)))  'CHAVE DE ACESSO - NFE

                Dim TipoDoctoFiscal = 0
                If CDbl(Registro.Tipo_Documento) = 1 Then 'Nota Fiscal
                    TipoDoctoFiscal = 1
                ElseIf CDbl(Registro.Tipo_Documento) = 55 Then 'NFE
                    TipoDoctoFiscal = 2
                ElseIf CDbl(Registro.Tipo_Documento) = 65 Then 'NFCe
                    TipoDoctoFiscal = 3
                End If

                _arquivoPAF.Write(TipoDoctoFiscal.ToString.PadRight(2, If(possuiEvidencia, "?"c, " "c)))
                _arquivoPAF.Write(vbCrLf)
            Next
        Catch ex As Exception
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Strips slashes, dashes, dots and spaces; a null or empty input returns "0".
    ''' </summary>
    Private Function TratarInscricaoEstadual(inscricaoEstadual As String) As String
        If String.IsNullOrEmpty(inscricaoEstadual) Then Return "0"
        Return inscricaoEstadual.Replace("/", "").
            Replace("-", "").
            Replace(".", "").
            Replace(" ", "")
    End Function

    ''' <summary>
    ''' Returning "0" for null or empty lets callers pass the result straight to CDbl, which is then
    ''' written as an all-zero number.
    ''' </summary>
    Private Function TratarCpfCnpj(CpfCnpj As String) As String
        If String.IsNullOrEmpty(CpfCnpj) Then Return "0"
        Return CpfCnpj.Replace("/", "").
            Replace("-", "").
            Replace(".", "").
            Replace(" ", "")
    End Function

    ''' <summary>
    ''' Builds a SELECT on SEL_EMPRESAS_FILIAIS filtered by the current company and branch codes
    ''' from Variaveis.
    ''' </summary>
    Private Function RetornarSqlBuscarDadosFilial() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT * ")
        sql.AppendLine("FROM SEL_EMPRESAS_FILIAIS")
        sql.AppendLine($"WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial}")
        Return sql.ToString
    End Function

End Class
