' Builds two kinds of text for the screens: a label naming where a record's data came from, and a
' tax observation assembled from database rules. Set_Informacoes_Extras turns a numeric origin
' code into a fixed label and writes it into a status strip at the bottom of the listed forms,
' creating the strip only when the options allow it. Get_Regra_OBS_Tipo_DOC reads item totals
' grouped by tax rates and rule text for a launch or an issued note. It fills each group's rule
' with those values, evaluates lines marked with # as calculations, and appends each distinct
' result to the caller's observation. Both routines, like Atualizar_Menu_Status, report progress
' through the main form's st_Status label.
Imports nMivorio.Tools
Imports ADODB
Imports Mivorio.Empresarial.Bibliotecas
Imports System.Text.RegularExpressions
Imports System.Environment
Imports System.Drawing.Printing

Partial Module Funcoes

    ''' <summary>
    ''' Shows the data origin of the current record in a status strip on the form, creating the
    ''' strip only when Opcoes.X_Adicionar is True and no strip exists yet.
    ''' </summary>
    Public Sub Set_Informacoes_Extras(Formulario As Form, Campo_Origem As Object, Opcoes As Opcoes_Informacoes_Extras)

        ' Only forms named in this list are handled; any other form returns without changes.
        Select Case Formulario.Name
            Case "frm_Compras_Cotacao", _
                 "frm_Compras_Ordem_Compra", _
                 "frm_Compras_Solicitacao", _
                 "frm_Compras_Solicitacao_Transferencias", _
                 "frm_Financeiro_Titulos_APagar", _
                 "frm_Financeiro_Titulos_AReceber", _
                 "frm_NotaFiscal_Entrada", _
                 "frm_Notas_Faturamento", _
                 "frm_Orcamentos", _
                 "frm_Orcamentos_Balcao", _
                 "frm_Ordem_Producao", _
                 "frm_Ordem_Servico", _
                 "frm_Ordem_Servico_Simplificado", _
                 "frm_Outras_Notas", _
                 "frm_Pedidos", _
                 "frm_Pedidos_Balcao", _
                 "frm_Pedidos_Rapido", _
                 "frm_Requisicao", _
                 "frm_Requisicao_Simplificada", _
                 "frm_Financeiro_Conta_Corrente_Transferencias", _
                 "frm_Financeiro_Lancamentos_Diarios", _
                 "frm_Notas_Faturamento_NFSe", _
                 "frm_Financeiro_Baixa_Titulos_Baixa", _
                 "frm_Financeiro_Recibos", _
                 "frm_Financeiro_Projecoes", _
                 "frm_Pre_Venda", _
                 "frm_Orcamentos_Gerar_Dados_Automaticos"

                ' Maps the input to a code: Nothing gives -1 (shown as "DIGITANDO..."), a
                ' non-numeric value gives -2 (shown as "-"), and a numeric value is used as it is,
                ' so "3" selects "IMPORTADO ORCAMENTO".
                Dim Valor As Long = -1

                If Not Campo_Origem Is Nothing Then
                    If IsNumeric(Campo_Origem) = True Then
                        Valor = CLng(Campo_Origem)
                    Else
                        Valor = -2
                    End If
                End If

                Dim Origem As String = ""

                ' Searches nested containers too, because the second argument is True; the result
                ' is an array, empty when no strip has been added yet.
                Dim Pesquisa As Object = Formulario.Controls.Find("stb_Informacoes_Extras", True)

                ' Codes outside -2 to 46 match no case and leave Origem empty, so the check below
                ' skips any update and the form keeps its previous label.
                Select Case Valor
                    Case -2
                        Origem = "-"
                    Case -1
                        Origem = "DIGITANDO..."
                    Case 0
                        Origem = "DIGITADO PELO USUARIO"
                    Case 1
                        Origem = "COPIADO"
                    Case 2
                        Origem = "IMPORTADO XML NFe"
                    Case 3
                        Origem = "IMPORTADO ORCAMENTO"
                    Case 4
                        Origem = "IMPORTADO PEDIDO"
                    Case 5
                        Origem = "IMPORTADO PRE VENDA"
                    Case 6
                        Origem = "IMPORTADO ORDEM SERVICO"
                    Case 7
                        Origem = "IMPORTADO NOTA FISCAL DE COMPRA"
                    Case 8
                        Origem = "IMPORTADO NOTA FISCAL DE OUTRAS"
                    Case 9
                        Origem = "IMPORTADO NOTA FISCAL DE VENDA"
                    Case 10
                        Origem = "IMPORTADO ORDEM DE COMPRA"
                    Case 11
                        Origem = "IMPORTADO SOLICITACAO DE COMPRA"
                    Case 12
                        Origem = "IMPORTADO REQUISICAO"
                    Case 13
                        Origem = "IMPORTADO PDV"
                    Case 14
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA NF VENDA"
                    Case 15
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA NF OUTRAS "
                    Case 16
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA NF COMPRA"
                    Case 17
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA PDV"
                    Case 18
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA ORCAMENTOS"
                    Case 19
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA PEDIDOS"
                    Case 20
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA ORDEM SERVICO"
                    Case 21
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA SOLICITACAO DE COMPRA"
                    Case 22
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA ORDEM DE COMPRA"
                    Case 23
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA COTACAO DE COMPRA"
                    Case 24
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA REQUISICAO"
                    Case 25
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA ORDEM DE PRODUCAO"
                    Case 26
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA FRACIONAMENTO"
                    Case 27
                        Origem = "IMPORTADO XML CTe"
                    Case 28
                        Origem = "IMPORTADO XML COTACAO DE COMPRA"
                    Case 29
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA BAIXA POR DEVOLUCAO NF OUTRAS"
                    Case 30
                        Origem = "LANCAMENTO GERADO VIA BAIXA MULTIPLA DE TITULOS"
                    Case 31
                        Origem = "LANCAMENTO GERADO VIA GNRE"
                    Case 32
                        Origem = "LANCAMENTO GERADO VIA BAIXA POR RETORNO BOLETO BANCARIO"
                    Case 33
                        Origem = "LANCAMENTO GERADO VIA BAIXA CR"
                    Case 34
                        Origem = "LANCAMENTO GERADO VIA BAIXA CP"
                    Case 35
                        Origem = "LANCAMENTO GERADO VIA JANELA BAIXA DE TITULOS"
                    Case 36
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA NF COMPRA - IMPOSTOS RETIDOS"
                    Case 37
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE BAIXA ADTO VIA NF VENDA"
                    Case 38
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE BAIXA ADTO VIA NF COMPRA"
                    Case 39
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA PDV - CR VIA BAIXA TEF"
                    Case 40
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA NF ENTRADA"
                    Case 41
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA BAIXA POR DEVOLUCAO NF ENTRADA"
                    Case 42
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA AGRUPAMENTO DE FATURA"
                    Case 43
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE SELECAO DE MULTIPLOS TITULOS NA BAIXA FINANCEIRA"
                    Case 44
                        Origem = "LANCAMENTO IMPORTADO VIA CAT"
                    Case 45
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA PREVENDA"
                    Case 46
                        Origem = "LANCAMENTO GERADO AUTOMATICAMENTE VIA TIPO DE ORCAMENTO"
                End Select

                If Trim(Origem) <> "" Then
                    ' With no existing strip, one is built only on request; otherwise the call
                    ' does nothing.
                    If Pesquisa.Length <= 0 Then
                        If Opcoes.X_Adicionar = True Then

                            Dim StatusStrip_Padrao As New StatusStrip()

                            ' Docked to the bottom so it sits under the form's other controls.
                            StatusStrip_Padrao.Dock = DockStyle.Bottom
                            StatusStrip_Padrao.Name = "stb_Informacoes_Extras"
                            StatusStrip_Padrao.TabIndex = 0


                            Dim tsslInformacoesExtras As New ToolStripStatusLabel()

                            ' The update branch below looks the label up by this exact name, so
                            ' the two must stay identical.
                            tsslInformacoesExtras.Name = "stb_Informacoes_Extras_Origem_Dados"
                            tsslInformacoesExtras.Dock = DockStyle.Fill
                            tsslInformacoesExtras.Text = Origem
                            tsslInformacoesExtras.Font = New Font("Tahoma", 8, FontStyle.Bold)

                            StatusStrip_Padrao.Items.AddRange(New ToolStripItem() {tsslInformacoesExtras})

                            Formulario.Controls.Add(StatusStrip_Padrao)
                        End If
                    Else
                        ' Late-bound access through Object: it takes the first strip found and
                        ' replaces its label text, so repeated calls reuse the same strip instead
                        ' of adding more.
                        Pesquisa(0).Items("stb_Informacoes_Extras_Origem_Dados").Text = Origem
                    End If
                End If
        End Select


    End Sub
    
    ''' <summary>
    ''' Writes the given text into the main form's status label.
    ''' </summary>
    Public Sub Atualizar_Menu_Status(ByRef Ds_Status As String)
        frm_Principal.st_Status.Text = Ds_Status
    End Sub

    ''' <summary>
    ''' Returns the observation text for a document. Nr_Origem 1 reads faturamento items by
    ''' CD_LANCAMENTO, 2 reads issued-note items by CD_NOTA, and any other value matches no case and
    ''' leaves the SQL empty. When no row yields rule text, the result is an empty string, not
    ''' Ds_Observacao.
    ''' </summary>
    Public Function Get_Regra_OBS_Tipo_DOC(ByVal Cod_Lancamento As String, Optional Ds_Observacao As String = "", Optional Nr_Origem As Long = 0) As String
        Dim Retorno As String = ""
        Dim Resultado As String = ""
        Dim Resultado_Formatado As String = ""
        Dim Expressao As String = ""

        Dim rsRegra_Observacoes As New Recordset

        Try
            Dim SQL As String = ""
            Dim vObs() As String
            Dim Contador As Integer

            ' Tells the user a lookup is running, and stays visible until the "Pronto." message at
            ' the end.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."

            With rsRegra_Observacoes
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the If
                ' below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient

                If .State = ObjectStateEnum.adStateOpen Then .Close()

                Select Case Nr_Origem
                    Case 1  'Baseado no Código de Lançamento
                        ' Grouping by the three rates and the rule text returns one row per
                        ' distinct combination, with quantities and amounts summed. Val keeps only
                        ' the leading number of Cod_Lancamento, so "12abc" queries 12 and
                        ' non-numeric text queries 0.
                        SQL = "SELECT AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBSERVACAO_DEVOLUCAO, " &
                              "SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, " &
                              "SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_IPI) AS VL_IPI, " &
                              "SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, " &
                              "SUM(VL_ICMS) AS VL_ICMS, SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST " &
                              "FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Val(Cod_Lancamento) &
                              " GROUP BY AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBSERVACAO_DEVOLUCAO"
                    Case 2
                        SQL = "SELECT AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBSERVACAO_DEVOLUCAO, " &
                              "SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, " &
                              "SUM(VL_TOTAL) AS VL_TOTAL, SUM(VL_IPI) AS VL_IPI, " &
                              "SUM(VL_BASE_ICMS) AS VL_BASE_ICMS, SUM(VL_BASE_ICMS_SUBST) AS VL_BASE_ICMS_SUBST, " &
                              "SUM(VL_ICMS) AS VL_ICMS, SUM(VL_ICMS_SUBST) AS VL_ICMS_SUBST " &
                              "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS    WHERE CD_NOTA       = " & Val(Cod_Lancamento) &
                              " GROUP BY AL_ICMS, AL_ICMS_SUBST, AL_IPI, DS_REGRA_OBSERVACAO_DEVOLUCAO"
                End Select

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, "", rsRegra_Observacoes, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then
                    Do Until .EOF
                        ' Cleared for each row, so one group's rule text never carries into the
                        ' next.
                        Retorno = ""

                        If Not IsDBNull(.Fields("DS_REGRA_OBSERVACAO_DEVOLUCAO").Value) Then
                            Retorno = .Fields("DS_REGRA_OBSERVACAO_DEVOLUCAO").Value

                            ' A rule with several lines is handled line by line; a single-line
                            ' rule only gets its @ placeholders replaced, in the Else branch
                            ' below.
                            vObs = Split(Retorno, vbCr)

                            If vObs.Length > 1 Then
                                Retorno = ""

                                For I As Integer = 0 To vObs.Length - 1
                                    ' A line containing # is a calculation. The # marks are
                                    ' removed, @FIELD placeholders take the row's values, dots are
                                    ' stripped and commas become dots, and Get_Calculo_SQL then
                                    ' evaluates the text. For example, "#@VL_ICMS*2" with VL_ICMS
                                    ' rendered as "1.234,50" becomes "1234.50*2". Any literal
                                    ' decimals in the rule must therefore be written with a comma,
                                    ' because a dot is removed.
                                    If vObs(I).IndexOf("#") >= 0 Then
                                        Expressao = Replace(vObs(I), "#", "",,, CompareMethod.Binary)

                                        ' Placeholders are replaced as plain text, field by field
                                        ' in the SELECT order, with case-sensitive matching.
                                        For Contador = 0 To .Fields.Count - 1
                                            Expressao = Replace(Expressao, "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                        Next

                                        Expressao = Replace(Expressao, ".", "",,, CompareMethod.Binary)
                                        Expressao = Replace(Expressao, ",", ".",,, CompareMethod.Binary)
                                        Expressao = Get_Calculo_SQL(Expressao)

                                        Retorno = Retorno & " " & Expressao
                                    ElseIf Trim(Retorno) = "" Then
                                        For Contador = 0 To .Fields.Count - 1
                                            If Contador = 0 Then
                                                Retorno = Replace(vObs(I), "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                            Else
                                                Retorno = Replace(Retorno, "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                            End If
                                        Next
                                    Else
                                        ' Later plain-text lines are appended with a space.
                                        ' Substitution then runs over the whole accumulated
                                        ' Retorno, including results already calculated.
                                        For Contador = 0 To .Fields.Count - 1
                                            If Contador = 0 Then
                                                Retorno = Retorno & " " & Replace(vObs(I), "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                            Else
                                                Retorno = Replace(Retorno, "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                            End If
                                        Next
                                    End If
                                Next
                            Else
                                For Contador = 0 To .Fields.Count - 1
                                    Retorno = Replace(Retorno, "@" & .Fields(Contador).Name, .Fields(Contador).Value,,, CompareMethod.Binary)
                                Next
                            End If
                        End If

                        ' Removes line feeds, collapses runs of spaces into one and trims, so text
                        ' split by CR/LF comes out as one line.
                        Retorno = Trim(Regex.Replace(Replace(Retorno, Chr(10), "",,, CompareMethod.Binary) & "", " +", " "))

                        If Trim(Retorno) <> "" Then
                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Observações Impostos."

                            ' The first row with text builds on the caller's Ds_Observacao; each
                            ' later row builds on the text accumulated so far.
                            If Trim(Resultado_Formatado) = "" Then
                                Resultado = Ds_Observacao
                            Else
                                Resultado = Resultado_Formatado
                            End If

                            ' Removes an earlier copy of this row's text and appends it again, so
                            ' it appears only once and at the end. The leading space also lets a
                            ' match at the very start count. For example, "A B" with Retorno "B"
                            ' becomes " A B", then " A", then " A B".
                            Resultado = Replace(" " & Resultado, " " & Retorno, "",,, CompareMethod.Binary)
                            Resultado = Resultado & " " & Retorno
                            
                            Resultado_Formatado = Resultado
                        End If

                        .MoveNext()
                    Loop
                End If

                If .State = ObjectStateEnum.adStateOpen Then .Close()
            End With

            ' Drops the reference after the recordset is closed; the result is built only from the
            ' local strings from here on.
            rsRegra_Observacoes = Nothing

            ' Final cleanup of the accumulated text. If no row produced text, Resultado is still
            ' "".
            If Trim(Resultado_Formatado) <> "" Then
                Resultado = Replace(Resultado_Formatado, Chr(10), "",,, CompareMethod.Binary)
                Resultado = Trim(Regex.Replace(Resultado, " +", " "))
            End If

            frm_Principal.st_Status.Text = "Pronto."

            ' Returns the observation that has collected each group's text after the caller's
            ' original text.
            Get_Regra_OBS_Tipo_DOC = Resultado
        Catch ex As Exception
            ' On any error the recordset is closed if still open, the message goes to Trata_Erros
            ' with this method's name, and whatever was accumulated so far is returned. The status
            ' label is not reset to "Pronto." on this path.
            If Not rsRegra_Observacoes Is Nothing AndAlso rsRegra_Observacoes.State = ObjectStateEnum.adStateOpen Then rsRegra_Observacoes.Close()

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

            Get_Regra_OBS_Tipo_DOC = Resultado
        End Try
    End Function

End Module
