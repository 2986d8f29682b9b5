' Builds the supplementary data of an outgoing invoice identified by lbl_Cod. It regenerates the
' note's message rows from a database view and appends interstate ICMS (DIFAL) and FCP totals to
' the observation text, then saves that text. It also splits the invoice total into installments
' using the payment form's day table, and reads back whether installments exist and what the
' note's status is. Every SQL statement here is built by concatenating lbl_Cod.Text, so that label
' must hold a numeric note code first. Failures go to Trata_Erros with the method name instead of
' propagating, so the functions then return their default value, 0.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the note's message rows. The DELETE runs first, so repeated calls do not pile up
    ''' rows. The INSERT then copies whatever SEL_GERA_NOTAS_EMITIDAS_MENSAGENS yields for the same
    ''' CD_NOTA.
    ''' </summary>
    Private Sub Gera_Mensagens()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Gerando Mensagens."

            ' Lets the form repaint so the status text appears before the blocking database calls;
            ' the same applies to the later DoEvents calls.
            System.Windows.Forms.Application.DoEvents()

            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_MENSAGENS WHERE CD_NOTA = " & lbl_Cod.Text)

            ConexaoBd.CnBanco.Execute("INSERT INTO dbo.TBL_NOTAS_EMITIDAS_MENSAGENS(CD_NOTA, CD_MENSAGEM, DS_MENSAGEM) SELECT" & vbTab & vbTab & vbTab & "                              CD_NOTA, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_GERA_NOTAS_EMITIDAS_MENSAGENS WHERE CD_NOTA = " & lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Mensagens Geradas com Sucesso."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Appends the DIFAL and FCP totals to txt_OBS and writes the observation back to
    ''' TBL_NOTAS_EMITIDAS. This happens only when Gera_Grupo_Difal_NFe holds.
    ''' </summary>
    Private Sub Observacao_DIFAL()

        Try

            ' Only finalidade 1 continues. The text is compared with a number through implicit
            ' conversion, so a non-numeric value raises an error and ends in the Catch.
            If txt_Finalidade_NFe.Text <> 1 Then Exit Sub

            ' Stops a second run on the same observation from appending the DIFAL sentences again.
            If txt_OBS.Text.IndexOf("Valor total do ICMS Interestadual para a UF de destino") >= 0 Then Exit Sub

            ' Runs for the note's entity before Gera_Grupo_Difal_NFe is tested.
            Get_Classificacao_Entidade(txt_Entidade.Text)

            Dim VL_ICMS_TOTAL_FCP_UF_DEST As Decimal = 0

            If Gera_Grupo_Difal_NFe Then

                Dim X_Valor As String

                X_Valor = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "vFCPUFDest", "SEL_NFE_OUTRAS_NOTAS_TOTAIS_PRODUTOS", "CD_NOTA = " & lbl_Cod.Text, "", "", False)

                ' An empty lookup counts as no FCP value.
                VL_ICMS_TOTAL_FCP_UF_DEST = If(String.IsNullOrEmpty(X_Valor), 0, CDbl(X_Valor))

                ' TbNotaEmitida must already be on this note's record. Values are formatted with
                ' two decimals and the comma is swapped for a dot, so 12,5 becomes 12.50.
                If CDbl(TbNotaEmitida.Fields("VL_ICMS_TOTAL_UF_DEST").Value) > 0 Then

                    txt_OBS.Text = Trim(txt_OBS.Text) & " Valor total do ICMS Interestadual para a UF de destino: " & Replace(Format(CDbl(TbNotaEmitida.Fields("VL_ICMS_TOTAL_UF_DEST").Value), "0.00"), ",", ".") & vbNewLine & _
                    "Valor total do ICMS Interestadual para a UF do remetente: " & Replace(Format(CDbl(TbNotaEmitida.Fields("VL_ICMS_TOTAL_UF_REMET").Value), "0.00"), ",", ".")

                End If

                ' Checked on its own because the FCP line can be present without the DIFAL line,
                ' when the destination total was zero. The earlier guard only looks for the DIFAL
                ' sentence.
                If VL_ICMS_TOTAL_FCP_UF_DEST > 0 AndAlso txt_OBS.Text.IndexOf("Valor do ICMS relativo Fundo Combate Pobreza (FCP) da UF destino") < 0 Then txt_OBS.Text = Trim(txt_OBS.Text) & " Valor do ICMS relativo Fundo Combate Pobreza (FCP) da UF destino: " & Replace(Format(CDbl(VL_ICMS_TOTAL_FCP_UF_DEST), "0.00"), ",", ".")

                ' Saves the observation whenever the DIFAL group applies, even if nothing was
                ' appended. Single quotes are doubled so the text stays one SQL literal.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = '" & Replace(Trim(txt_OBS.Text), "'", "''") & "' WHERE CD_NOTA = " & lbl_Cod.Text)

                ' Gravando MD5 dos registros incluidos\alterados no cabeçalho
                GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the note code when at least one installment row exists for it, otherwise 0. After an
    ''' error the function ends without Return, so it also yields 0.
    ''' </summary>
    Private Function Documento_Verifica_Parcela() As Long

        Try

            Dim TbParcelas As New ADODB.Recordset
            Dim SQL As String = ""
            Dim Documento_Gerado As Long

            With TbParcelas
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real row count rather than -1,
                ' which the tests on RecordCount in this file depend on.
                .CursorLocation = CursorLocationEnum.adUseClient

                SQL = "SELECT CD_NOTA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbParcelas, SQL)

                SQL = String.Empty

                If .RecordCount = 0 Then

                    Documento_Gerado = 0

                Else

                    ' Every returned row carries the filtered CD_NOTA, so reading the first one is
                    ' enough.
                    Documento_Gerado = .Fields("CD_NOTA").Value

                End If

                .Close()

            End With

            TbParcelas = Nothing

            Return Documento_Gerado

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function

    ''' <summary>
    ''' Inserts one TBL_NOTAS_EMITIDAS_PARCELAS row per row of the payment form's day table. The net
    ''' total is split evenly and the leftover cents go to the first installments. Existing rows for
    ''' the note are not removed here.
    ''' </summary>
    Private Sub Documento_Gera_Parcelas()

        Try

            Dim Valor_Inteiro As Double
            Dim ICMS_Retido_Gera_Parcelas As Double = 0

            Dim Resto_Valor As Double

            ' Implicit conversion of the text; a non-numeric total raises an error and ends in the
            ' Catch.
            Dim X_VL_Total As Double = ed_VlTotalNF.Text

            Dim CD_Forma_Pagamento As Long = CLng(txt_FrPagto.Text)

            Dim VL_ADICIONAL_PARCELAS As String = ""

            ' A fixed amount added to every installment on top of its share. A non-numeric or
            ' empty lookup becomes 0.
            VL_ADICIONAL_PARCELAS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_ADICIONAL_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CD_Forma_Pagamento, "", "", False)

            If Not IsNumeric(VL_ADICIONAL_PARCELAS) Then

                VL_ADICIONAL_PARCELAS = "0"

            End If

            If X_VL_Total = 0 Then

                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            End If

            ' Deductions apply only when both Funrural and the capital-quota percentage are
            ' positive. For example, total 1100, Funrural 30, products 1000 and 2% give 1100 - 30
            ' - 20 = 1050. With a zero percentage the Funrural amount stays in the total.
            If ed_VlFunrural.Text > 0 Then

                If Not IsNumeric(Pr_Cota_Capital) Then Pr_Cota_Capital = 0

                If Pr_Cota_Capital > 0 Then

                    X_VL_Total = X_VL_Total - ed_VlFunrural.Text

                    Dim VL_Cota_Capitalizacao As String = ed_VlProdutos.Text * Pr_Cota_Capital / 100

                    X_VL_Total = X_VL_Total - VL_Cota_Capitalizacao

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."

            System.Windows.Forms.Application.DoEvents()

            Dim X_Vencimento_Fim_Semana As String

            ' The payment form's weekend method, handed to Calcula_Vencimento_Titulo_Fim_Semana
            ' for each due date; it is 0 when unset.
            X_Vencimento_Fim_Semana = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CD_Forma_Pagamento, "", "", False)

            If Not IsNumeric(X_Vencimento_Fim_Semana) Then X_Vencimento_Fim_Semana = "0"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."

            System.Windows.Forms.Application.DoEvents()

            Dim TbFormasPagamento As New ADODB.Recordset

            Dim SQL As String

            With TbFormasPagamento
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Each row is one installment. CD_ITEM becomes NR_PARCELA and NR_DIAS is the
                ' offset from the issue date.
                SQL = "SELECT CD_ITEM, NR_DIAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO = " & CD_Forma_Pagamento & ")"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFormasPagamento, SQL)

                SQL = String.Empty

                If .RecordCount > 0 Then

                    If X_VL_Total > 0 Then

                        ' The even share per installment, before truncation.
                        Valor_Inteiro = X_VL_Total / TbFormasPagamento.RecordCount

                        ' Cuts the quotient's text after the integer digits, the decimal comma
                        ' and two more characters. This keeps two decimals without rounding,
                        ' and the cents lost go to Resto_Valor.
                        Valor_Inteiro = Strings.Left(Valor_Inteiro, Strings.Len(Format(Int(Valor_Inteiro), "0")) + 3)

                        Resto_Valor = X_VL_Total - (Valor_Inteiro * TbFormasPagamento.RecordCount)

                        ' Converts the remainder to whole cents. For 100 over 3 installments the
                        ' share is 33.33 and the rest is 100 - 99.99 = 0.01, which becomes 1.
                        Resto_Valor = Math.Round(Resto_Valor * 100)

                    End If

                    ' Stays 0 when the net total is zero or negative, or smaller than one cent per
                    ' installment. That case ends in the no-financial-value message.
                    If Valor_Inteiro > 0 Then

                        ' The entity's preferred due day, as two digits.
                        Dim X_Dia As String = Format(CDbl(Calcula_Melhor_Dia(txt_Entidade.Text)), "00")

                        If X_Validar_Melhor_Forma_Pagamento = True Then Calcula_Melhor_Dia_Forma_Pagamento(txt_FrPagto.Text, X_Dia)

                        Do Until .EOF

                            ' Spreads the cent remainder. AbsolutePosition is 1-based, so
                            ' installments 1 up to Resto_Valor each get one cent more, or one cent
                            ' less when the remainder is negative. In the 100/3 case only the
                            ' first becomes 33.34, and 33.34 + 33.33 + 33.33 = 100.
                            If Resto_Valor > 0 Then

                                If Resto_Valor >= (CInt(.AbsolutePosition)) Then

                                    ICMS_Retido_Gera_Parcelas = 0.01

                                Else

                                    ICMS_Retido_Gera_Parcelas = 0

                                End If

                            ElseIf Resto_Valor < 0 Then

                                If (Resto_Valor * -1) >= (CInt(.AbsolutePosition)) Then

                                    ICMS_Retido_Gera_Parcelas = -0.01

                                Else

                                    ICMS_Retido_Gera_Parcelas = 0

                                End If

                            End If

                            ' The raw due date is the issue date plus the row's day count, held as
                            ' text.
                            Dim X_Dt_Emissao As String = CDate(txt_DtEmissao.Text).AddDays(.Fields("Nr_Dias").Value)

                            If IsNumeric(X_Dia) Then

                                ' A positive preferred day replaces the day of that due date and
                                ' keeps its month and year. It is capped at the month's length, so
                                ' day 31 in a 30-day month becomes 30.
                                If CDbl(X_Dia) > 0 Then

                                    Dim X_Dia_Venc As String = X_Dia
                                    Dim X_Mes_Venc As String = DatePart(DateInterval.Month, CDate(X_Dt_Emissao))
                                    Dim X_Ano_Venc As String = DatePart(DateInterval.Year, CDate(X_Dt_Emissao))

                                    Dim X_Qt_Dias_Mes As String = DateTime.DaysInMonth(X_Ano_Venc, X_Mes_Venc)

                                    If X_Dia_Venc > X_Qt_Dias_Mes Then

                                        X_Dia_Venc = X_Qt_Dias_Mes

                                    End If

                                    ' Rebuilt in day/month/year order before the weekend
                                    ' adjustment reads it.
                                    X_Dt_Emissao = X_Dia_Venc & "/" & X_Mes_Venc & "/" & X_Ano_Venc

                                    ' Receives the built date and the weekend method. The INSERT
                                    ' then formats X_Dt_Emissao as it stands after this call.
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Vencimento_Fim_Semana, txt_FrPagto.Text, X_Dt_Emissao)

                                    ' VL_PARCELA is the share plus the cent adjustment plus the
                                    ' additional amount, with the comma turned into a dot.
                                    ' DT_VENCIMENTO goes as yyyy/MM/dd with CONVERT style 102.
                                    ' DT_ATUALIZACAO is the server time shifted by the same day
                                    ' count.
                                    ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                "(    CD_NOTA,                 " & _
                                                "CD_USUARIO,             " & _
                                                "CD_USUARIOAT,            " & _
                                                "NR_PARCELA,                  " & _
                                                "DT_ATUALIZACAO,                                                                                                                      " & _
                                                "DT_VENCIMENTO,                                                                " & _
                                                "VL_PARCELA) " & _
                                                "VALUES                                  " & _
                                                "(" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & .Fields("Cd_Item").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(X_Dt_Emissao), "yyyy/MM/dd") & "',102), " & Replace(Valor_Inteiro + ICMS_Retido_Gera_Parcelas + VL_ADICIONAL_PARCELAS, ",", ".") & ")")

                                Else

                                    ' A preferred day of 0, or a non-numeric day in the outer
                                    ' Else, skips the day replacement. The insert is otherwise the
                                    ' same.
                                    Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Vencimento_Fim_Semana, txt_FrPagto.Text, X_Dt_Emissao)

                                    ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                "(    CD_NOTA,                 " & _
                                                "CD_USUARIO,             " & _
                                                "CD_USUARIOAT,            " & _
                                                "NR_PARCELA,                  " & _
                                                "DT_ATUALIZACAO,                                                                                                                      " & _
                                                "DT_VENCIMENTO,                                                                " & _
                                                "VL_PARCELA) " & _
                                                "VALUES                                  " & _
                                                "(" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & .Fields("Cd_Item").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(X_Dt_Emissao), "yyyy/MM/dd") & "',102), " & Replace(Valor_Inteiro + ICMS_Retido_Gera_Parcelas + VL_ADICIONAL_PARCELAS, ",", ".") & ")")

                                End If

                            Else

                                Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Vencimento_Fim_Semana, txt_FrPagto.Text, X_Dt_Emissao)

                                ConexaoBd.CnBanco.Execute("INSERT INTO TBL_NOTAS_EMITIDAS_PARCELAS " & _
                                                                "(    CD_NOTA,                 " & _
                                                                "CD_USUARIO,             " & _
                                                                "CD_USUARIOAT,            " & _
                                                                "NR_PARCELA,                  " & _
                                                                "DT_ATUALIZACAO,                                                                                                                      " & _
                                                                "DT_VENCIMENTO,                                                                " & _
                                                                "VL_PARCELA) " & _
                                                                "VALUES                                  " & _
                                                                "(" & lbl_Cod.Text & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & .Fields("Cd_Item").Value & ", CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4).AddDays(.Fields("Nr_Dias").Value), "yyyy/MM/dd HH:mm:ss") & "',102), CONVERT(DATETIME, '" & Format(CDate(X_Dt_Emissao), "yyyy/MM/dd") & "',102), " & Replace(Valor_Inteiro + ICMS_Retido_Gera_Parcelas + VL_ADICIONAL_PARCELAS, ",", ".") & ")")

                            End If

                            .MoveNext()

                        Loop

                    Else

                        MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    End If

                    ' Clears the per-call totals once all installments are written.
                    Valor_Inteiro = 0
                    Resto_Valor = 0
                    ICMS_Retido_Gera_Parcelas = 0

                End If

                .Close()

            End With

            TbFormasPagamento = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Reads CD_STATUS for the note. It returns 0 when lbl_Cod is not numeric, since the function
    ''' ends without Return. It also returns 0 after any error, including a code with no row, where
    ''' reading the field at EOF fails and goes to Trata_Erros.
    ''' </summary>
    Private Function Documento_Status() As Byte

        Try

            If IsNumeric(lbl_Cod.Text) Then

                Dim TbStatusDocumento As New ADODB.Recordset
                Dim SQL As String = ""
                Dim CD_STATUS As Byte

                With TbStatusDocumento
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    SQL = "SELECT CD_STATUS FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbStatusDocumento, SQL)

                    SQL = String.Empty

                    CD_STATUS = .Fields("CD_STATUS").Value

                    .Close()

                End With

                TbStatusDocumento = Nothing

                Return CD_STATUS

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function

End Class
