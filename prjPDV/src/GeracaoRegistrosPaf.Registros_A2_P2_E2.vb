' Writes three kinds of fixed-width text records (A2, P2 and E2) to the shared writer _arquivoPAF,
' one line for each row returned by a query through the repository. Each method updates the status
' labels, then writes the fields of a line in a fixed order, cutting values with Mid and padding
' them to set widths. Shared evidence lists decide when a payment, unit or stock field is filled
' with "?". On any exception a method closes the shared writer and reports the message with its
' own name through Trata_Erros.
Imports System.Data.Common
Imports System.IO
Imports Mivorio.Empresarial.Bibliotecas.Fiscal
Imports Mivorio.Empresarial.DBO

Partial Public Class GeracaoRegistrosPaf


    Private Sub Gerar_Registros_A2()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - A2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            ' Rows are typed Object, so each field is read through late binding. A missing column
            ' fails only at run time and goes to the Catch block.
            For Each item In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFA2())
                ' Dates listed as tampered get "?" fill in place of the payment method.
                Dim incluirInformacoesMeioPagamento = _evidenciasMeiosPagamento.Any(Function(od) od = item.DT_LANCAMENTO)

                _arquivoPAF.Write("A2")
                ' CDate then "yyyyMMdd" gives an 8-digit date. For example, March 5 of a year
                ' becomes yyyy0305.
                _arquivoPAF.Write(Format(CDate(item.DT_LANCAMENTO), "yyyyMMdd"))

                ' The evidence check wins over the document type. A row that is not flagged and
                ' has a type other than 1, 2 or 3 gets no 25-character field at all.
                If incluirInformacoesMeioPagamento Then
                    _arquivoPAF.Write(String.Empty.PadRight(25, "?"c))
                ElseIf (item.CD_TIPO_DOCUMENTO = 1) Then
                    ' A null payment method becomes 25 spaces for type 1. For types 2 and 3 it
                    ' becomes "Dinheiro" padded on the right.
                    _arquivoPAF.Write(String.Format("{0,-25}", Mid(If(item.DS_FORMA_PAGAMENTO_ECF, Space(25)), 1, 25)))
                ElseIf (item.CD_TIPO_DOCUMENTO = 2) OrElse (item.CD_TIPO_DOCUMENTO = 3) Then
                    _arquivoPAF.Write(String.Format("{0,-25}", Mid(If(item.DS_FORMA_PAGAMENTO_ECF, "Dinheiro"), 1, 25)))
                End If

                ' The document type code is written as it is, with no padding.
                _arquivoPAF.Write(item.CD_TIPO_DOCUMENTO)
                ' Only a comma decimal separator is stripped. For example, 12.5 becomes
                ' "0000000012,50", then "000000001250".
                _arquivoPAF.Write(Replace(Format(CDbl(item.VL_TOTAL_CUPOM), "#0000000000.00"), ",", ""))

                ' Only version 2.00 appends the 14-digit CPF/CNPJ and the 10-digit coupon number,
                ' both zero-padded on the left.
                If Me._versao = "2.00" Then
                    _arquivoPAF.Write(TratarCpfCnpj(item.NR_CPFCNPJ).PadLeft(14, "0"c))
                    _arquivoPAF.Write(item.NR_CUPOM_FISCAL.ToString.PadLeft(10, "0"c))
                End If

                _arquivoPAF.Write(vbNewLine)
            Next
        Catch ex As Exception
            ' After Close, any later Write on this writer throws.
            _arquivoPAF.Close()

            ' GetCurrentMethod names this method, so the report says which record type failed.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    Private Sub Gerar_Registros_P2()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - P2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            For Each item In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFP2())
                ' A flagged material changes only the unit field of its P2 line.
                Dim incluirInformacoesMaterial = _evidenciasMateriais.Any(Function(od) od = item.CD_MATERIAL)
                _arquivoPAF.Write("P2")
                ' The branch CPF/CNPJ comes from _dadosFilial, so it is the same on every P2 line.
                _arquivoPAF.Write(TratarCpfCnpj(_dadosFilial.NR_CPFCNPJ))
                ' The barcode is used only when numeric; otherwise the material code is used, cut
                ' or padded to 14.
                _arquivoPAF.Write(String.Format("{0,-14}", Mid(If(IsNumeric(item.CD_CODBARRA), item.CD_CODBARRA, item.CD_MATERIAL), 1, 14)))
                ' Dots are removed from the CEST before it is cut to 7. A null CEST becomes 7
                ' spaces.
                _arquivoPAF.Write(String.Format("{0,-7}", If(item.CD_CEST Is Nothing, "", Mid(item.CD_CEST.ToString.Replace(".", ""), 1, 7))))
                ' A null NCM becomes 8 spaces, and a longer one is cut to 8.
                _arquivoPAF.Write(String.Format("{0,-8}", If(item.CD_NCM Is Nothing, "", Mid(item.CD_NCM, 1, 8))))
                _arquivoPAF.Write(String.Format("{0,-50}", Mid(item.DS_MATERIAL, 1, 50)))
                If incluirInformacoesMaterial Then
                    ' For tampered materials, inner spaces also become "?"; E2 pads with "?" but
                    ' keeps inner spaces.
                    _arquivoPAF.Write(Mid(item.DS_UNIDADE, 1, 6).Replace(" ", "?").PadRight(6, "?"c))
                Else
                    _arquivoPAF.Write(String.Format("{0,-6}", Mid(item.DS_UNIDADE, 1, 6)))
                End If
                _arquivoPAF.Write("A")

                ' Item types 0 and 99 give "T", and any other type gives "P".
                If (item.CD_TIPO_ITEM = 0) Or (item.CD_TIPO_ITEM = 99) Then
                    _arquivoPAF.Write("T")
                Else
                    _arquivoPAF.Write("P")
                End If

                ' I, N and F write the letter followed by "0000". T writes S or T followed by a
                ' 4-digit rate. Any other value writes nothing, so the line is shorter.
                Select Case item.NR_SITTRIBUTARIA_ECF
                    Case "I"
                        _arquivoPAF.Write("I0000")
                    Case "N"
                        _arquivoPAF.Write("N0000")
                    Case "F"
                        _arquivoPAF.Write("F0000")
                    Case "T"
                        If item.X_SERVICO Then
                            _arquivoPAF.Write("S")
                            ' The rate fills 4 digits. For example, 5 becomes "05,00", then
                            ' "0500".
                            _arquivoPAF.Write(Replace(Format(item.AL_ISS, "0#.00"), ",", ""))
                        Else
                            _arquivoPAF.Write("T")
                            ' This uses the same 4-digit rate format as ISS. For example, 18
                            ' becomes "18,00", then "1800".
                            _arquivoPAF.Write(Replace(Format(item.AL_ICMS_DENTRO_UF, "0#.00"), ",", ""))
                        End If
                End Select

                ' The sale value uses the same 12-digit layout as the A2 total. For example, 3.9
                ' becomes "000000000390".
                _arquivoPAF.Write(Replace(Format(CDbl(item.VL_VENDA), "#0000000000.00"), ",", ""))
                _arquivoPAF.Write(vbNewLine)
            Next
        Catch ex As Exception
            _arquivoPAF.Close()

            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

    Private Sub Gerar_Registros_E2()
        Try
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - E2."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

            ' _gerarEstoqueParcial is passed only to the query builder, so it affects which rows
            ' come back and not how a line is written.
            For Each item In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFE2(_gerarEstoqueParcial))
                ' Stock is treated as tampered when either the company or the material is listed.
                Dim semEstoque =
                    _evidenciasEstoque.Any(Function(od) od = item.CD_EMPRESA) OrElse
                      _evidenciasMateriais.Any(Function(od) od = item.CD_MATERIAL)

                _arquivoPAF.Write("E2")
                _arquivoPAF.Write(TratarCpfCnpj(_dadosFilial.NR_CPFCNPJ))
                _arquivoPAF.Write(String.Format("{0,-14}", Mid(If(IsNumeric(item.CD_CODBARRA), item.CD_CODBARRA, item.CD_MATERIAL), 1, 14)))
                _arquivoPAF.Write(String.Format("{0,-7}", If(item.CD_CEST Is Nothing, "", Mid(item.CD_CEST.ToString.Replace(".", ""), 1, 7))))
                _arquivoPAF.Write(String.Format("{0,-8}", If(item.CD_NCM Is Nothing, "", Mid(item.CD_NCM, 1, 8))))
                _arquivoPAF.Write(String.Format("{0,-50}", Mid(item.DS_MATERIAL, 1, 50)))
                ' For flagged stock, the unit is padded with "?" up to 6 characters.
                _arquivoPAF.Write(If(semEstoque,
                                    Mid(item.DS_UNIDADE, 1, 6).PadRight(6, "?"c),
                                    String.Format("{0,-6}", Mid(item.DS_UNIDADE, 1, 6))))

                ' The sign is written apart, so only the magnitude is formatted.
                If (CDbl(item.NR_ESTOQUE_DISPONIVEL) >= 0) Then
                    _arquivoPAF.Write("+")
                    ' Six whole and three decimal digits. For example, 12.5 becomes "000012,500",
                    ' then "000012500". Right keeps only the last 9 characters.
                    _arquivoPAF.Write(Right(Replace(Format(CDbl(item.NR_ESTOQUE_DISPONIVEL), "#000000.000"), ",", ""), 9))
                Else
                    _arquivoPAF.Write("-")
                    ' Negating the value keeps the formatted magnitude free of a minus sign. For
                    ' example, -3.25 becomes "-", then "000003,250", then "000003250".
                    _arquivoPAF.Write(Right(Replace(Format(CDbl(item.NR_ESTOQUE_DISPONIVEL) * -1, "#000000.000"), ",", ""), 9))
                End If

                _arquivoPAF.Write(vbNewLine)
            Next
        Catch ex As Exception
            _arquivoPAF.Close()

            ' The writer has already been closed above, so any records left in this run are not
            ' written.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
        End Try
    End Sub

End Class
