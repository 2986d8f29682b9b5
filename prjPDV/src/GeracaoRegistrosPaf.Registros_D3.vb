' Writes the D3 lines of a PAF text file, one line per row returned by the D3 query, as
' fixed-width fields appended to the shared _arquivoPAF writer. Both methods use the same query,
' evidence check and field order. The version 200 method widens the unit value to fourteen digits
' and leaves out the discount, surcharge and total fields. Each row's CD_ITEM is looked up in one
' of four evidence code lists chosen by X_DETALHE_ITEM, and a match changes how the description is
' padded. _arquivoPAF must be open before either method runs; on any error it is closed and the
' message goes to Trata_Erros.
Imports System.IO
Imports prj_PDV.My.Resources
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class GeracaoRegistrosPaf

#Region "Variaveis para controle de evidências nas informações da D3, D4 e G5."


#End Region
#Region "3.2.1 - Registro D3: Cupom Fiscal, Nota Fiscal/Consumidor e Bilhete de Passagem - Mapa Resumo de ECF"


    ''' <summary>
    ''' Emits one D3 line per row, including discount, surcharge and total. Rows are late bound, so
    ''' a missing column or an unconvertible value raises at run time and ends the loop through the
    ''' Catch.
    ''' </summary>
    Private Sub Gerar_Registros_D3()

        Try


            'Mudar label
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D3."
            ' Mirrors the progress text into the status bar so both show the current step.
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
            ' Rows come back as Object, so every member access below is resolved at run time
            ' against the query's column names.
            For Each Resultado As Object In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD3())

                ' Stays False when X_DETALHE_ITEM is outside 0 to 3, so such rows get the plain
                ' space-padded description.
                Dim evidenciarItem = False

                ' 0 searches _evidenciasItensOrcamento, 1 _evidenciasServicosOrcamento, 2
                ' _evidenciasItensOrdensServico and 3 _evidenciasServicosOrdensServico; at most
                ' one branch runs per row.
                If Resultado.X_DETALHE_ITEM = 0 Then
                    evidenciarItem = _evidenciasItensOrcamento.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 1 Then
                    evidenciarItem = _evidenciasServicosOrcamento.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 2 Then
                    evidenciarItem = _evidenciasItensOrdensServico.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 3 Then
                    evidenciarItem = _evidenciasServicosOrdensServico.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If


                'Gravar o tipo do registro.
                _arquivoPAF.Write("D3")
                ' Document number as thirteen zero-padded digits, e.g. 42 becomes 0000000000042.
                _arquivoPAF.Write(Format(CDbl(Resultado.CD_DAV), "0000000000000"))
                ' Formats the date with dashes and then strips them, leaving eight digits in year,
                ' month, day order.
                _arquivoPAF.Write(Replace(Format(CDate(Resultado.DT_EMISSAO), "yyyy-MM-dd"), "-", ""))
                _arquivoPAF.Write(Format(CDbl(Resultado.CD_ITEM), "000"))
                ' Uses the barcode when it is numeric, otherwise the material code; Mid cuts to 14
                ' characters and the -14 alignment pads with spaces on the right.
                _arquivoPAF.Write($"{Mid(If(IsNumeric(Resultado.CD_CODBARRA), Resultado.CD_CODBARRA, Resultado.CD_MATERIAL), 1, 14),-14}")
                If evidenciarItem Then
                    ' For evidenced items, tabs are removed, the text is cut to 100 and spaces
                    ' become '?', then the field is padded with '?', so "ABC D" becomes "ABC?D"
                    ' followed by 95 '?'.
                    Dim descricao As String = Mid(Trim(Mid(Replace(CStr(Resultado.DS_MATERIAL), vbTab, ""), 1, 100).Replace(" ", "?")), 1, 100)
                    _arquivoPAF.Write(descricao.PadRight(100, "?"c))
                Else
                    _arquivoPAF.Write($"{Mid(Replace(CStr(Resultado.DS_MATERIAL), vbTab, ""), 1, 100),-100}")
                End If
                ' Decimal.Round uses banker's rounding and never adds digits, so the digits
                ' written follow the parsed scale, capped at NR_CASAS_DECIMAIS_VALOR_UNITARIO;
                ' Decimal.Parse uses the current culture.
                Dim valorUnitario = Decimal.Round(Decimal.Parse(Resultado.VL_UNITARIO), Integer.Parse(Resultado.NR_CASAS_DECIMAIS_VALOR_UNITARIO))
                Dim quantidade = Decimal.Round(Decimal.Parse(Resultado.NR_QUANTIDADE), Integer.Parse(Resultado.NR_CASAS_DECIMAIS_QUANTIDADE))  'Indica a quantidade total do item comercializado.
                ' Removing the comma drops a comma decimal separator, e.g. 1,5 becomes 15 and then
                ' 0000015; PadLeft only pads, so a value longer than seven digits is written in
                ' full.
                _arquivoPAF.Write(quantidade.ToString.Replace(",", "").PadLeft(7, "0"c))
                _arquivoPAF.Write($"{Mid(Resultado.DS_UNIDADE, 1, 3),-03}") 'Código da Unidade de Medida de comercialização utilizada para o item comercializado a que se refere o registro. 
                ' Same separator removal, padded to eight digits, e.g. 2,50 becomes 00000250.
                _arquivoPAF.Write(valorUnitario.ToString.Replace(",", "").PadLeft(8, "0"c)) 'Valor unitário do produto.
                ' "#000000.00" gives at least six integer digits and two decimals; with the comma
                ' removed, 12,5 becomes 00001250.
                _arquivoPAF.Write(Replace(Format(CDbl(Resultado.VL_DESCONTO_ITEM), "#000000.00"), ",", ""))
                _arquivoPAF.Write(Replace(Format(CDbl(Resultado.VL_ACRESCIMO_ITEM), "#000000.00"), ",", ""))
                ' Adds the surcharge to the net total before formatting to twelve integer digits
                ' plus two decimals, e.g. 100 plus 5 gives 00000000010500.
                _arquivoPAF.Write(Replace(Format(CDbl(Resultado.VL_TOTAL_LIQUIDO + CDbl(Resultado.VL_ACRESCIMO_ITEM)), "#000000000000.00"), ",", ""))

                'Gravando o Imposto da D3 para produtos.
                If Not Resultado.X_SERVICO Then
                    ' Products write their tax situation code as stored, followed by the ICMS
                    ' rate.
                    _arquivoPAF.Write(Resultado.NR_SITTRIBUTARIA_ECF)
                    ' The comma is stripped before conversion, so the four digits come from how
                    ' the rate prints: 18,00 becomes 1800, while 7 becomes 0007.
                    _arquivoPAF.Write(Format(CDbl(Replace(CStr(Resultado.AL_ICMS), ",", "")), "0000"))

                    'Gravando o Imposto da D3 para servicos.
                ElseIf Resultado.X_SERVICO Then
                    ' Services write a fixed S in place of the tax situation, followed by the ISS
                    ' rate in the same four-digit form.
                    _arquivoPAF.Write("S")
                    _arquivoPAF.Write(Format(CDbl(Replace(CStr(Resultado.AL_ISS), ",", "")), "0000"))

                End If

                'Grava se o item está cancelado.
                _arquivoPAF.Write(Resultado.X_CANCELADO)
                ' The decimal counts used for rounding quantity and unit value close the line,
                ' before the line break.
                _arquivoPAF.Write(Resultado.NR_CASAS_DECIMAIS_QUANTIDADE)
                _arquivoPAF.Write(Resultado.NR_CASAS_DECIMAIS_VALOR_UNITARIO)
                'Finalizar linha e passar para próximo registro.
                _arquivoPAF.Write(vbCrLf)

            Next Resultado
        Catch ex As Exception
            ' Closes the file on failure; lines already written stay in it and the remaining rows
            ' are skipped. Trata_Erros receives the message plus the method name.
            _arquivoPAF.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same fields up to the unit value, which is padded to fourteen digits, then goes
    ''' straight to the tax fields with no discount, surcharge or total.
    ''' </summary>
    Private Sub Gerar_Registros_D3_Versao_200()

        Try


            'Mudar label
            frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D3."
            frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text
            For Each Resultado As Object In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD3())

                Dim evidenciarItem = False

                ' Same evidence list selection by X_DETALHE_ITEM as in Gerar_Registros_D3.
                If Resultado.X_DETALHE_ITEM = 0 Then
                    evidenciarItem = _evidenciasItensOrcamento.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 1 Then
                    evidenciarItem = _evidenciasServicosOrcamento.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 2 Then
                    evidenciarItem = _evidenciasItensOrdensServico.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If

                If Resultado.X_DETALHE_ITEM = 3 Then
                    evidenciarItem = _evidenciasServicosOrdensServico.Any(Function(codigo) codigo = Resultado.CD_ITEM)
                End If


                'Gravar o tipo do registro.
                _arquivoPAF.Write("D3")
                _arquivoPAF.Write(Format(CDbl(Resultado.CD_DAV), "0000000000000"))
                _arquivoPAF.Write(Replace(Format(CDate(Resultado.DT_EMISSAO), "yyyy-MM-dd"), "-", ""))
                _arquivoPAF.Write(Format(CDbl(Resultado.CD_ITEM), "000"))
                _arquivoPAF.Write($"{Mid(If(IsNumeric(Resultado.CD_CODBARRA), Resultado.CD_CODBARRA, Resultado.CD_MATERIAL), 1, 14),-14}")
                ' An evidenced description is padded with '?' instead of spaces, exactly as in
                ' Gerar_Registros_D3.
                If evidenciarItem Then
                    Dim descricao As String = Mid(Trim(Mid(Replace(CStr(Resultado.DS_MATERIAL), vbTab, ""), 1, 100).Replace(" ", "?")), 1, 100)
                    _arquivoPAF.Write(descricao.PadRight(100, "?"c))
                Else
                    _arquivoPAF.Write($"{Mid(Replace(CStr(Resultado.DS_MATERIAL), vbTab, ""), 1, 100),-100}")
                End If
                Dim valorUnitario = Decimal.Round(Decimal.Parse(Resultado.VL_UNITARIO), Integer.Parse(Resultado.NR_CASAS_DECIMAIS_VALOR_UNITARIO))
                Dim quantidade = Decimal.Round(Decimal.Parse(Resultado.NR_QUANTIDADE), Integer.Parse(Resultado.NR_CASAS_DECIMAIS_QUANTIDADE))  'Indica a quantidade total do item comercializado.
                _arquivoPAF.Write(quantidade.ToString.Replace(",", "").PadLeft(7, "0"c))
                _arquivoPAF.Write($"{Mid(Resultado.DS_UNIDADE, 1, 3),-03}") 'Código da Unidade de Medida de comercialização utilizada para o item comercializado a que se refere o registro. 
                ' Fourteen digits in this layout, e.g. 2,50 becomes 00000000000250.
                _arquivoPAF.Write(valorUnitario.ToString.Replace(",", "").PadLeft(14, "0"c)) 'Valor unitário do produto.

                'Gravando o Imposto da D3 para produtos.
                If Not Resultado.X_SERVICO Then
                    _arquivoPAF.Write(Resultado.NR_SITTRIBUTARIA_ECF)
                    _arquivoPAF.Write(Format(CDbl(Replace(CStr(Resultado.AL_ICMS), ",", "")), "0000"))

                    'Gravando o Imposto da D3 para servicos.
                ElseIf Resultado.X_SERVICO Then
                    _arquivoPAF.Write("S")
                    _arquivoPAF.Write(Format(CDbl(Replace(CStr(Resultado.AL_ISS), ",", "")), "0000"))

                End If

                'Grava se o item está cancelado.
                _arquivoPAF.Write(Resultado.X_CANCELADO)
                _arquivoPAF.Write(Resultado.NR_CASAS_DECIMAIS_QUANTIDADE)
                _arquivoPAF.Write(Resultado.NR_CASAS_DECIMAIS_VALOR_UNITARIO)
                'Finalizar linha e passar para próximo registro.
                _arquivoPAF.Write(vbCrLf)

            Next Resultado
        Catch ex As Exception
            ' As in Gerar_Registros_D3, the file is closed and the remaining rows are not written.
            _arquivoPAF.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
#End Region

End Class
