Partial Public Class GeracaoRegistrosPaf

#Region " Registro R06 "

    ''' <summary>
    ''' Writes one fixed-width R06 line for each returned record whose origin is one of the listed
    ''' end-of-day codes. Each line ends with CR LF.
    ''' </summary>
    Private Sub Gerar_Registros_R06()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R06."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

        Try
            ' Records are late-bound Object, so a column name that is missing or misspelled only
            ' fails at run time, inside the Catch.
            For Each registro As Object In Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR06())

                ' This is evidence when the printer's code is listed, or when the record's
                ' CO_ORIGEM is listed.
                Dim ehEvidencia = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasDemaisDocumentos.Any(Function(x) x = registro.CO_ORIGEM)

                ' Any other origin code is skipped without writing anything.
                If (New List(Of String) From {"CM", "CC", "CN", "NC", "RG", "LX", "MF", "RZ"}).Contains(Trim(registro.DS_ORIGEM)) Then
                    'Tipo do registro.
                    Call _arquivoPAF.Write("R06")
                    'Numero Serie da Impressora.
                    Call _arquivoPAF.Write(String.Format("{0,-20}", Trim(Me._impressoraECF.Serie), 1, 20))
                    'Marca Fabricante MF Adicional.
                    Call _arquivoPAF.Write(CType(String.Format("{0,-1}", Mid(Variaveis.Ds_MFA_Adicional_ECF, 1, 1)), String))

                    'Modelo do Equipamento
                    If ehEvidencia = True Then
                        ' For evidence, spaces become "?" and the field is padded with "?", e.g.
                        ' "AB 12" gives "AB?12" followed by 15 "?".
                        Call _arquivoPAF.Write(Mid(Trim(Me._impressoraECF.Modelo.Replace(" ", "?")), 1, 20).PadRight(20, "?"c))
                    Else
                        Call _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(Me._impressoraECF.Modelo), 1, 20)))
                    End If
                    'Número do Usuário.
                    If IsNumeric(Variaveis.Nr_Usuario_ECF) = True Then
                        ' A numeric user number is zero-padded to two digits, e.g. 3 gives "03".
                        ' Anything non-numeric falls back to "01".
                        Call _arquivoPAF.Write(Format(CDbl(Variaveis.Nr_Usuario_ECF), "00"))
                    Else
                        Call _arquivoPAF.Write("01")
                    End If
                    'Número do Cupão Fiscal Final dia
                    If Not Trim(registro.DS_ORIGEM) = "LX" AndAlso Not Trim(registro.DS_ORIGEM) = "RZ" AndAlso Not Trim(registro.DS_ORIGEM) = "MF" Then
                        ' CC takes its 9-digit counter from NR_CUPOM_FISCAL, and the other origins
                        ' take it from NR_COO. GNF has no IsNumeric guard, so a non-numeric value
                        ' throws and ends the whole pass.
                        Call _arquivoPAF.Write(Format(CDbl(If(Trim(registro.DS_ORIGEM) = "CC", registro.NR_CUPOM_FISCAL, registro.NR_COO)), "000000000"))
                        '- Informar o contador GNF, T16, implementado por acumulação de 1 (um) do valor de GNF do
                        'registro R02, com 6 dígitos, de GNF final no dia.
                        Call _arquivoPAF.Write(Format(CDbl(registro.NR_GNF), "000000"))
                        '- Informar o valor do contador GRG, T17, implementado por acumulação de 1 (um) em GRG de
                        'registro R02. Campo com 6(seis) dígitos. Com GRG final no dia.
                        Call _arquivoPAF.Write(If(IsNumeric(registro.NR_GRG), Format(CDbl(registro.NR_GRG), "000000"), "000000"))
                        '- Informar o valor do contador de Cupom de Crédito de Debito, T18, implementado por acumulação de
                        '1 (um) em CCDC no dia com 4 posições, constante do registro R02.
                        Call _arquivoPAF.Write(If(IsNumeric(registro.NR_CDC), Format(CDbl(registro.NR_CDC), "0000"), "0000"))
                    Else
                        ' LX, RZ and MF carry only the COO. GNF, GRG and CDC are written as zeros
                        ' of the same widths (6, 6 and 4).
                        Call _arquivoPAF.Write(Format(CDbl(registro.NR_COO), "000000000"))
                        Call _arquivoPAF.Write("000000")
                        Call _arquivoPAF.Write("000000")
                        Call _arquivoPAF.Write("0000")
                    End If
                    'Finalidade do documento.
                    Call _arquivoPAF.Write(registro.DS_ORIGEM)
                    'Data do final do dia.
                    Call _arquivoPAF.Write(Replace(Format(CType(registro.DT_FINAL, DateTime), "yyyy-MM-dd"), "-", ""))
                    'Hora do final do dia.
                    Call _arquivoPAF.Write(Replace(Format(registro.HR_FINAL, "HH:mm:ss"), ":", ""))
                    'Caractere de pulo de linha.
                    Call _arquivoPAF.Write(vbNewLine)
                End If
            Next

        Catch ex As Exception
            ' After Close, any further write to this StreamWriter throws, so nothing more can be
            ' added to the file once this pass fails.
            Call _arquivoPAF.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

#End Region
#Region " Registro R07 "

    ''' <summary>
    ''' Writes one R07 payment line per record. A record is written only if NR_SERIE is exactly 20
    ''' characters and its origin is not CC or RG. A null NR_SERIE is skipped.
    ''' </summary>
    Private Sub Gerar_Registros_R07()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R07."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

        Try
            For Each registro As Object In Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR07())

                If (registro.NR_SERIE IsNot Nothing AndAlso (Len(registro.NR_SERIE) = 20 AndAlso registro.DS_ORIGEM <> "CC" AndAlso registro.DS_ORIGEM <> "RG")) Then
                    Dim ehEvidencia = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasDemaisDocumentos.Any(Function(x) x = registro.CO_ORIGEM)

                    'Tipo do registro.
                    Call _arquivoPAF.Write("R07")
                    'Número de Serie da Impressora.
                    Call _arquivoPAF.Write(String.Format("{0,-20}", Mid(Me._impressoraECF.Serie, 1, 20)))
                    'Marca Fabricante MF Adicional.
                    Call _arquivoPAF.Write(CType(String.Format("{0,-1}", Mid(Variaveis.Ds_MFA_Adicional_ECF, 1, 1)), String))
                    'Modelo do Equipamento.
                    If ehEvidencia = True Then
                        Call _arquivoPAF.Write(Mid(Trim(Me._impressoraECF.Modelo.Replace(" ", "?")), 1, 20).PadRight(20, "?"c))
                    Else
                        Call _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(Me._impressoraECF.Modelo), 1, 20)))
                    End If
                    'Número do Usuário.
                    If IsNumeric(Variaveis.Nr_Usuario_ECF) = True Then
                        Call _arquivoPAF.Write(Format(CDbl(Variaveis.Nr_Usuario_ECF), "00"))
                    Else
                        Call _arquivoPAF.Write("01")
                    End If
                    'COO
                    Call _arquivoPAF.Write(Format(CDbl(registro.NR_DOCUMENTO), "000000000"))
                    'Cupom de crédito e Débito, COO declarado em R01, campo 06.
                    Call _arquivoPAF.Write(If(registro.DS_ORIGEM <> "RV", "000000000", Format(CDbl(registro.NR_CCF), "000000000")))
                    'GNF
                    Call _arquivoPAF.Write(Format(CDbl(registro.NR_GNF), "000000"))
                    'Descricao da Forma de Pagamento.
                    If CDbl(registro.NR_DOCUMENTO) > 0 Then
                        ' A positive document number uses the printer's payment description,
                        ' otherwise the general one. A null description becomes 15 blanks.
                        If Not registro.DS_FORMA_PAGAMENTO_ECF Is Nothing Then
                            Call _arquivoPAF.Write(String.Format("{0,-15}", Mid(Trim(registro.DS_FORMA_PAGAMENTO_ECF), 1, 15)))
                        Else
                            Call _arquivoPAF.Write(Space(15))
                        End If
                    Else
                        If Not registro.DS_FORMA_PAGAMENTO Is Nothing Then
                            Call _arquivoPAF.Write(String.Format("{0,-15}", Mid(Trim(registro.DS_FORMA_PAGAMENTO), 1, 15)))
                        Else
                            Call _arquivoPAF.Write(Space(15))
                        End If
                    End If
                    'Valor Pago no Documento.
                    Call _arquivoPAF.Write(Replace(Format(CDbl(registro.VL_LANCAMENTO), "#00000000000.00"), ",", ""))

                    ' NC and CFC are always flagged as cancelled with the full amount. Other
                    ' origins are flagged only when CD_STATUS is 4.
                    If registro.DS_ORIGEM = "NC" OrElse registro.DS_ORIGEM = "CFC" Then
                        Call _arquivoPAF.Write("S")
                        ' The amount is 13 digits: 1234.5 formats as "00000001234,50" under a
                        ' comma-decimal culture and becomes "0000000123450". That width holds only
                        ' where the decimal separator is a comma.
                        Call _arquivoPAF.Write(Replace(Format(CDbl(registro.VL_LANCAMENTO), "#00000000000.00"), ",", ""))
                    Else
                        If Not registro.CD_STATUS Is Nothing Then
                            If registro.CD_STATUS = 4 Then
                                Call _arquivoPAF.Write("S")
                                Call _arquivoPAF.Write(Replace(Format(CDbl(registro.VL_LANCAMENTO), "#00000000000.00"), ",", ""))
                            Else
                                Call _arquivoPAF.Write("N")
                                ' Thirteen zeros keep the line the same width as a cancelled
                                ' amount.
                                Call _arquivoPAF.Write("0000000000000")
                            End If
                        Else
                            Call _arquivoPAF.Write("N")
                            Call _arquivoPAF.Write("0000000000000")
                        End If
                    End If

                    'Caractere de pulo de linha.
                    Call _arquivoPAF.Write(vbNewLine)
                End If


            Next

        Catch ex As Exception
            Call _arquivoPAF.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

#End Region

End Class
