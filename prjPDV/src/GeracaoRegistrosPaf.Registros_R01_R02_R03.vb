' Writes the R01, R02 and R03 lines of a fixed-width PAF text file through the shared writer
' _arquivoPAF, one or more lines per row returned by a repository query, each ending in vbNewLine.
' R01 describes each printer from its own query row. R02 and R03 take the serial, model and user
' number from the shared _impressoraECF and Nr_Usuario_ECF, and take only counters and amounts
' from each row. R03 writes per-rate ICMS and ISSQN lines, then thirteen fixed totalizer lines for
' each row of a third query. The writer, _impressoraECF, _dadosFilial and the evidence lists are
' read here and must be set beforehand; all three methods report failures through Trata_Erros
' instead of rethrowing.
Imports System.Reflection
Imports nMivorio.Tools.Numero
Imports prj_PDV.Repositorios
Imports Mivorio.Empresarial.DBO

Partial Public Class GeracaoRegistrosPaf

    ''' <summary>R01: each fiscal printer (RetornarSqlPesquisaRegistroPAFR01), with the branch's CNPJ, the developer and the PAF-ECF.</summary>
    Private Sub Gerar_Registros_R01()
        ' The label and the status bar show the same text, so the user sees which record type is
        ' being generated.
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R01."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
        Try
            ' Rows come back as Object, so every field access below is late bound. A column
            ' missing from the query fails at run time inside the Try. Each printer row yields
            ' exactly one R01 line.
            For Each impressora In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR01())
                _arquivoPAF.Write("R01")
                ' Appending "" turns a Nothing field into an empty string before Trim. Mid then
                ' cuts to 20 characters and the format pads with spaces on the right, so the field
                ' is exactly 20 wide. The same trim, cut and pad pattern gives the fixed widths of
                ' the text fields that follow.
                _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(impressora.NR_SERIE & ""), 1, 20)))
                ' One character is taken from Ds_MFA_Adicional_ECF; when it is empty, the format
                ' writes a single space.
                _arquivoPAF.Write(String.Format("{0,-1}", Mid(Ds_MFA_Adicional_ECF, 1, 1)))
                _arquivoPAF.Write(String.Format("{0,-7}", Mid(Trim(impressora.DS_TIPO_ECF & ""), 1, 7)))
                _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(impressora.DS_MODELO & ""), 1, 20)))
                _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(impressora.DS_MODELO_ECF & ""), 1, 20)))
                _arquivoPAF.Write(String.Format("{0,-10}", Mid(Trim(impressora.DS_VERSAO_SOFTWARE_BASICO_ECF & ""), 1, 10)))
                ' A value that is not a date becomes eight zeros here, and six zeros in the time
                ' field below, instead of failing the line.
                _arquivoPAF.Write(If(IsDate(impressora.DT_VERSAO_SOFTWARE_BASICO_ECF), Format(CDate(impressora.DT_VERSAO_SOFTWARE_BASICO_ECF), "yyyyMMdd"), "00000000"))
                _arquivoPAF.Write(If(IsDate(impressora.HR_VERSAO_SOFTWARE_BASICO_ECF), Format(CDate(impressora.HR_VERSAO_SOFTWARE_BASICO_ECF), "HHmmss"), "000000"))
                ' A non-numeric box number becomes 0. The format "000" gives three digits, e.g. 7
                ' becomes 007; a number above 999 is written with more digits and widens the line.
                _arquivoPAF.Write(Format(CDbl(If(IsNumeric(impressora.NR_CAIXA), impressora.NR_CAIXA, 0)), "000"))
                ' Dots, slash and dash are stripped from the branch document number, and the
                ' result is cut to 14 characters and space-padded. For example, 12.345.678/0001-90
                ' becomes 12345678000190.
                _arquivoPAF.Write(String.Format("{0,-14}", Mid(Replace(Replace(Replace(_dadosFilial.NR_CPFCNPJ & "", ".", ""), "/", ""), "-", ""), 1, 14)))
                ' The developer and the PAF-ECF as the PAF's credential data and its identification name them, the file's period and the ER-PAF-ECF version.
                _arquivoPAF.Write("11222333000181" & String.Format("{0,-40}{1,-40}{2,-10}{3,-32}", "MIVORIO SISTEMAS LTDA", "MIVORIO EMPRESARIAL PDV", Mid(VersaoPaf, 1, 10), Mid(Ds_MD5_EXE.ToUpper, 1, 32)))
                ' The period dates have no IsDate guard, so an unset or invalid _dataInicial or
                ' _dataFinal throws and ends the R01 loop through the Catch. The version keeps its
                ' first four characters after its dots are removed, e.g. 1.2.3 becomes 123.
                _arquivoPAF.Write(Format(CDate(_dataInicial), "yyyyMMdd") & Format(CDate(_dataFinal), "yyyyMMdd") & Mid(Replace(Ds_Versao_ER_ECF, ".", ""), 1, 4))
                _arquivoPAF.Write(vbNewLine)
            Next
        Catch ex As Exception
            ' The writer is closed before the error is reported; lines already written for earlier
            ' printers stay in the file.
            _arquivoPAF.Close()
            ' The message joins the exception text with the name of the running method, so the
            ' report shows which record type failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>R02: each Z reduction of the printer in the period (RetornarSqlPesquisaRegistroPAFR02).</summary>
    Private Sub Gerar_Registros_R02()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R02."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
        Try
            ' One R02 line is written per reduction row. The printer identity fields come from
            ' _impressoraECF, not from the row, so every line of the file carries the same serial
            ' and model.
            For Each reducao In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR02())
                ' The line is marked when the current printer's code is in _evidenciasECFs, or
                ' this reduction's counter is in _evidenciasReducaoZ. The flag changes only how
                ' the model field is written.
                Dim isImpressoraEvidenciada = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse
                                              _evidenciasReducaoZ.Any(Function(x) x = reducao.NR_CONTADOR_REDUCAO_Z)
                _arquivoPAF.Write("R02")
                ' The trimmed serial is left-aligned and space-padded to at least 20 characters.
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))
                If isImpressoraEvidenciada Then
                    ' On a marked line, spaces in the model become ? and the field is padded to 20
                    ' with ? instead of spaces. For example, "AB 12" gives "AB?12" followed by
                    ' fifteen ?. Replace runs before Trim, so leading or trailing spaces also
                    ' become ?.
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    ' An unmarked line keeps the plain layout: the model is cut to 20 characters
                    ' and space-padded.
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If
                ' The ECF user number is written as two digits; when it is not numeric, the code
                ' writes 01.
                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                ' The reduction counter takes 6 digits, the operation counter 9 and the restart
                ' counter 6. Each becomes zeros when its column is not numeric.
                _arquivoPAF.Write(Format(CDbl(If(IsNumeric(reducao.NR_CONTADOR_REDUCAO_Z), reducao.NR_CONTADOR_REDUCAO_Z, 0)), "000000"))
                _arquivoPAF.Write(Format(CDbl(If(IsNumeric(reducao.NR_CONTADOR_ORDEM_OPERACAO), reducao.NR_CONTADOR_ORDEM_OPERACAO, 0)), "000000000"))
                _arquivoPAF.Write(Format(CDbl(If(IsNumeric(reducao.NR_CONTADOR_REINICIO), reducao.NR_CONTADOR_REINICIO, 0)), "000000"))
                ' The movement date has no IsDate check, so a null or invalid value throws and
                ' stops the remaining R02 lines. The reduction date and time below fall back to
                ' zeros instead.
                _arquivoPAF.Write(Format(CDate(reducao.DT_MOVIMENTO), "yyyyMMdd"))
                _arquivoPAF.Write(If(IsDate(reducao.DT_REDUCAO_Z), Format(CDate(reducao.DT_REDUCAO_Z), "yyyyMMdd"), "00000000"))
                _arquivoPAF.Write(If(IsDate(reducao.HR_REDUCAO_Z), Format(CDate(reducao.HR_REDUCAO_Z), "HHmmss"), "000000"))
                ' With a comma decimal separator, the gross total becomes 14 digits with two
                ' implied decimals, e.g. 1234.5 gives 00000000123450. Only a comma is stripped
                ' from the formatted text.
                _arquivoPAF.Write(Replace(Format(CDbl(If(IsNumeric(reducao.VL_TOTAL_BRUTO), reducao.VL_TOTAL_BRUTO, 0)), "#000000000000.00"), ",", ""))
                ' The last field of every R02 line is the constant N.
                _arquivoPAF.Write("N")
                _arquivoPAF.Write(vbNewLine)
            Next
        Catch ex As Exception
            ' As in R01, the writer is closed first, and then the error is passed to Trata_Erros
            ' with this method's name.
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' R03 writes per-rate lines from the ICMS query, then from the ISSQN query, then thirteen
    ''' fixed totalizer lines for each row of the third query. All of them share the serial, MFA,
    ''' model and user fields of R02. The totalizer field is seven characters in every variant: for
    ''' example "01T1800", "F1" plus five spaces, or "Can-T" plus two spaces.
    ''' </summary>
    Private Sub Gerar_Registros_R03()
        frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - R03."
        frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
        Try
            ' ic_cont_ecf numbers the rate totalizers. It starts at 1, carries on from the ICMS
            ' loop into the ISSQN loop, and is reset before the fixed totalizers.
            Dim ic_cont_ecf As Long

            ic_cont_ecf = 1

            ' Each ICMS row gives one line. The line is marked when the printer, the reduction
            ' counter, or the ICMS list _evidenciaICMSReducaoZ matches.
            For Each objeto In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR03("ICMS"))
                Dim cupomReducaoZ = objeto
                Dim isImpressoraEvidenciada = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse
                                              _evidenciasReducaoZ.Any(Function(x) x = cupomReducaoZ.NR_CONTADOR_REDUCAO_Z) OrElse
                                              _evidenciaICMSReducaoZ.Any(Function(x) x = cupomReducaoZ.NR_CONTADOR_REDUCAO_Z)

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                ' There is no IsNumeric guard here, unlike R02, so a non-numeric reduction counter
                ' throws and ends R03 through the Catch.
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' The sequence, the letter T and the rate together form seven characters. With a
                ' comma decimal separator, the second ICMS row at 18 percent gives 02T1800.
                _arquivoPAF.Write(Format(CDbl(ic_cont_ecf), "00") & "T" & Replace(Format(CDbl(cupomReducaoZ.NR_ALIQUOTA), "#00.00"), ",", ""))
                ' The base is written as 13 digits with two implied decimals, e.g. 1234.5 gives
                ' 0000000123450. A value needing more than 11 integer digits widens the field.
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_BASE_ICMS), "#00000000000.00"), ",", ""))
                _arquivoPAF.Write(vbNewLine)

                ' The counter is not reset per reduction, so rows from different reductions share
                ' one running sequence.
                ic_cont_ecf += 1
            Next

            ' The ISSQN loop continues the same sequence. After three ICMS lines, the first ISSQN
            ' line is numbered 04; it uses the letter S and takes its base from VL_BASE_CALCULO.
            For Each objeto In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR03("ISSQN"))
                Dim cupomReducaoZ = objeto
                ' Besides the printer and reduction lists, the ISSQN lines are also marked by a
                ' match in _evidenciaISSReducaoZ.
                Dim isImpressoraEvidenciada = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse
                                              _evidenciasReducaoZ.Any(Function(x) x = cupomReducaoZ.NR_CONTADOR_REDUCAO_Z) OrElse
                                              _evidenciaISSReducaoZ.Any(Function(x) x = cupomReducaoZ.NR_CONTADOR_REDUCAO_Z)

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' The layout matches the ICMS rate field, with S in place of T, e.g. the fourth
                ' line at 5 percent gives 04S0500.
                _arquivoPAF.Write(Format(CDbl(ic_cont_ecf), "00") & "S" & Replace(Format(CDbl(cupomReducaoZ.NR_ALIQUOTA), "#00.00"), ",", ""))
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_BASE_CALCULO), "#00000000000.00"), ",", ""))
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1
            Next

            ' The reset makes the fixed totalizers start at 1, however many rate lines came
            ' before.
            ic_cont_ecf = 1

            ' Each row of this query expands into thirteen lines in a fixed order, all carrying
            ' that row's reduction counter. No list specific to ICMS or ISSQN takes part in
            ' marking these lines.
            For Each objeto In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFR03(""))
                Dim cupomReducaoZ = objeto
                Dim isImpressoraEvidenciada = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse
                                              _evidenciasReducaoZ.Any(Function(x) x = cupomReducaoZ.NR_CONTADOR_REDUCAO_Z)

                ' Each row advances the counter thirteen times, from 1 to 14, so this check
                ' returns it to 1 at the start of every row after the first. In every row F gets
                ' 1, I 2, N 3, FS 4, Is 5 and NS 6, while the later totalizers write no number.
                If ic_cont_ecf > 9 Then
                    ic_cont_ecf = 1                                                                     'Zera contadores
                End If

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("F" & Format(CDbl(ic_cont_ecf), "0") & "     ")                                           ' Registrar Letra F (Tipo Subtotalizacao T Fixo)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_SUBSTITUICAO_TRIBUTARIA), "#00000000000.00"), ",", "")) 'Retorna somatoria de ICMS Substituicao Tributaria
                _arquivoPAF.Write(vbNewLine)

                ' Every totalizer line is followed by an increment, even where no digit is
                ' written, so the count per row stays at thirteen.
                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("I" & Format(CDbl(ic_cont_ecf), "0") & "     ")                          ' Registrar Letra I (Tipo Subtotalizacao Isento Fixo)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_ISENTO), "#00000000000.00"), ",", ""))          'Retorna somatoria de ICMS Isento
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("N" & Format(CDbl(ic_cont_ecf), "0") & "     ")                                     ' Registrar Letra N (Tipo Subtotalizacao Nao Incidencia Fixo)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_NAO_INCIDENCIA), "#00000000000.00"), ",", ""))       'Retorna o somatorio de ICMS Nao Incidencia
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' Two-letter totalizers get four trailing spaces instead of five, which keeps the
                ' field at seven characters.
                _arquivoPAF.Write("FS" & Format(CDbl(ic_cont_ecf), "0") & "    ")                        'Registrar Letra FS (Tipo Subtotalizacao Fixo ECF Substituicao Tributaria)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_SUBSTITUICAO_TRIBUTARIA), "#00000000000.00"), ",", ""))       'Retorna somatoria de ISSQN Substituição Tributária
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("Is" & Format(CDbl(ic_cont_ecf), "0") & "    ")                               ' Registrar Letra Is (Tipo Subtotalizacao Isento Fixo)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_ISENTO), "#00000000000.00"), ",", ""))         'Retorna somatoria de ISSQN Isento
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' NS carries the sixth and last sequence digit of the row; the counter then moves
                ' on to 7, which is never written.
                _arquivoPAF.Write("NS" & Format(CDbl(ic_cont_ecf), "0") & "    ")                               ' Registrar Letra NS (Tipo Subtotalizacao Fixo ECF Nao incidencia)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_NAO_ICIDENCIA), "#00000000000.00"), ",", ""))            'Retorna somatoria de ISSQN Nao Incidencia
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' OPNF and the totalizers after it write no sequence digit, so their increments
                ' only push the counter past 9 for the reset check.
                _arquivoPAF.Write("OPNF   ")                                                                                          ' Registrar Letra OPNF (Tipo Subtotalizacao Fixo ECF operacoes nao fiscais)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_TOTAL_OPERACAO_NAO_FISCAIS), "#00000000000.00"), ",", ""))     'Retorna somatoria de Operacoes Nao Fiscais
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' Discount, surcharge and cancellation lines each come in an ICMS form (suffix T)
                ' and an ISSQN form (suffix S), and each form reads its own column.
                _arquivoPAF.Write("DT     ")                                                                                    ' Registrar Letra D (Tipo Descontos e T (Tributada))
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_DESCONTO), "#00000000000.00"), ",", "")) 'Retorna somatoria de Descontos de Itens referente aos Itens do Cupom Fiscal
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("DS     ")                                                                                    ' Registrar Letra D (Tipo Descontos e S (ISSQN)
                ' DS reads VL_ISSQN_DESCONTO, the ISSQN counterpart of the VL_ICMS_DESCONTO value
                ' written on the DT line.
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_DESCONTO), "#00000000000.00"), ",", "")) 'Retorna somatoria de Descontos de Itens referente aos Itens do Cupom Fiscal
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' Surcharge amounts use the same 13-digit layout as every other R03 amount, with
                ' the comma decimal separator removed.
                _arquivoPAF.Write("AT     ")                                                                                       ' Registrar Letra A (Tipo Acrescimos e T (Tributada))
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_ACRESCIMO), "#00000000000.00"), ",", "")) 'Retorna somatoria de Acrescimos de ICMS referente aos Itens do Cupom Fiscal
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("AS     ")                                                                                        ' Registrar Letra A (Tipo Acrescimos e S (ISSQN)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_ACRESCIMO), "#00000000000.00"), ",", ""))  'Retorna somatoria de Acrescimos de ISSQN referente aos Itens do Cupom Fiscal
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                ' Cancellation lines are the last two of each row; Can-T reads VL_ICMS_CANCELADO
                ' and Can-S reads VL_ISSQN_CANCELADO.
                _arquivoPAF.Write("Can-T  ")                                                                                         ' Registrar Letra Can-T (Tipo Cancelamento ICMS e T (Tributada))
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ICMS_CANCELADO), "#00000000000.00"), ",", "")) ' 'Retorna somatoria de Cancelamento de ICMS referente aos Itens do Cupom Fiscal
                _arquivoPAF.Write(vbNewLine)

                ic_cont_ecf += 1

                _arquivoPAF.Write("R03")
                _arquivoPAF.Write(String.Format("{0,-20}", Trim(_impressoraECF.Serie), 1, 20))
                _arquivoPAF.Write(String.Format("{0,-1}", Trim(Ds_MFA_Adicional_ECF), 1, 1))

                If isImpressoraEvidenciada Then
                    _arquivoPAF.Write((Mid(Trim(_impressoraECF.Modelo.Replace(" ", "?")), 1, 20)).PadRight(20, "?"))
                Else
                    _arquivoPAF.Write(String.Format("{0,-20}", Mid(Trim(_impressoraECF.Modelo), 1, 20)))
                End If

                _arquivoPAF.Write(If(IsNumeric(Nr_Usuario_ECF), Format(CDbl(Nr_Usuario_ECF), "00"), "01"))
                _arquivoPAF.Write(Format(CDbl(cupomReducaoZ.NR_CONTADOR_REDUCAO_Z), "000000"))
                _arquivoPAF.Write("Can-S  ")                                                                                        ' Registrar Letra Can-S (Tipo Cancelamento ISSQN e S (ISSQN)
                _arquivoPAF.Write(Replace(Format(CDbl(cupomReducaoZ.VL_ISSQN_CANCELADO), "#00000000000.00"), ",", "")) 'Poderá ser repetido para emitir a Totalização de ISSQN quando ocorrer cancelamento de serviço
                _arquivoPAF.Write(vbNewLine)

                ' This last increment leaves the counter at 14, which the check at the top of the
                ' loop resets for the next row.
                ic_cont_ecf += 1
            Next

        Catch ex As Exception
            ' Here the writer is not closed before the error is reported, so lines written before
            ' the failure remain in the still-open file.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

End Class
