' Handles the extra-value, re-billing, observation and accounting-table parts of the other-notes
' form. Nearly every routine keys off the note code in lbl_Cod, which is checked with IsNumeric or
' put straight into SQL against the connection CnBanco. Long steps report progress in
' frm_Principal's status bar and call DoEvents so the bar repaints. Failures go to Trata_Erros
' along with the name of the method that failed.
Imports ADODB
Imports System.ComponentModel

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each item of the note, adds its share of the extra value to the unit price, recomputes
    ''' the line total and reruns the tax rules for that item. For example, unit 10.00, extra 0.50
    ''' and quantity 4 give unit 10.50 and total 42.00. Running it again adds the extra value a
    ''' second time.
    ''' </summary>
    Private Sub Atualiza_Valor_Unitario_Adicional()
        Try
            ' The text is converted implicitly for the comparison, so non-numeric text raises an
            ' exception that the outer Catch reports.
            If txt_VlAdicionalUnitario.Text > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Valor Adicional no Valor Unitário."
                System.Windows.Forms.Application.DoEvents()

                Call Loading_Inicia()

                Dim Rst As New Recordset
                Dim Sql$ = ""

                ' A client-side cursor fills RecordCount, which the loop below depends on; State 1
                ' means the recordset is already open.
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    If .State = 1 Then .Close()
                End With

                Sql = "SELECT " & _
                      "CD_NOTA, " & _
                      "CD_ITEM, " & _
                      "VL_UNITARIO, " & _
                      "VL_UNITARIO_ADICIONAL_RATEAR, " & _
                      "NR_QUANTIDADE, " & _
                      "VL_TOTAL " & _
                      "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                      "WHERE (CD_NOTA = " & lbl_Cod.Text & ")"

                ' A dynamic cursor with pessimistic locking lets each row be changed in place and
                ' saved with Update.
                With Rst
                    .Open(Sql,
                          ,
                          CursorTypeEnum.adOpenDynamic,
                          LockTypeEnum.adLockPessimistic)

                End With

                Sql = String.Empty

                Try
                ' Any failure in the loop cancels the pending edit and closes the recordset. It is
                ' then rethrown, so the outer Catch still ends the loading indicator and reports
                ' the error.
                If Rst.RecordCount > 0 Then
                    Rst.MoveFirst()

                    Do While Not Rst.EOF
                        Rst.Fields("VL_UNITARIO").Value = Rst.Fields("VL_UNITARIO").Value + Rst.Fields("VL_UNITARIO_ADICIONAL_RATEAR").Value
                        Rst.Fields("VL_TOTAL").Value = Rst.Fields("VL_UNITARIO").Value * Rst.Fields("NR_QUANTIDADE").Value
                        ' The row is saved before the tax routine runs because that routine gets
                        ' only the note and item codes, not the new values.
                        Rst.Update()
                        Call Regra_Calculo_Impostos(Me, Rst.Fields!CD_NOTA.Value, Rst.Fields!CD_ITEM.Value, 2)
                        Rst.MoveNext()
                    Loop
                End If
                Catch
                    If Rst.EditMode <> EditModeEnum.adEditNone Then Rst.CancelUpdate()
                    Rst.Close()
                    Throw
                End Try

                Rst.Close()
                Rst = Nothing

                Call Loading_Fim()

                frm_Principal.st_Status.Text = "Pronto."
                System.Windows.Forms.Application.DoEvents()
            End If

        Catch ex As Exception
            ' Loading_Fim is called again here because a failure skips the normal call after the
            ' loop.
            Call Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the simplified DANFE report, and does nothing unless a note is loaded.
    ''' </summary>
    Private Sub btn_VisualizarDanfeSimplficado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_VisualizarDanfeSimplficado.Click
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            Call Relatorio_Danfe(True)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, re-bills the document and fetches its key and series for type "NFO". If
    ''' a key comes back, it stores the key, reloads the form, queries the receipt, updates the
    ''' series record and refreshes the MD5. An empty key leaves the stored note unchanged after
    ''' re-billing.
    ''' </summary>
    Private Sub btn_Reprocessar_Faturamento_Click(sender As Object, e As EventArgs) Handles btn_Reprocessar_Faturamento.Click
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            If MsgBox("Confirma Re-Faturar o Documento?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                Call Documento_NotaFiscal(True, True)

                Dim ChaveNFe$ = String.Empty
                Dim SerieNota$ = String.Empty

                Call Retorna_Chave_Lancamento_Serie_Reprocessar("NFO", _
                                                                lbl_Cod.Text, _
                                                                ChaveNFe, _
                                                                SerieNota, _
                                                                Codigo_Empresa, _
                                                                Codigo_Filial)

                If Trim(ChaveNFe) <> "" Then
                    Dim CmdChave As New Command
                    With CmdChave
                        .ActiveConnection = CnBanco
                        .CommandType = CommandTypeEnum.adCmdText
                        ' The key is bound as a parameter sized to its own length, while the note
                        ' code is appended as text.
                        .CommandText = "UPDATE TBL_NOTAS_EMITIDAS SET NR_CHAVE_NFE = ? WHERE CD_NOTA = " & lbl_Cod.Text
                        .Parameters.Append(.CreateParameter("NR_CHAVE_NFE", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Len(ChaveNFe), ChaveNFe))
                        .Execute()
                    End With
                    CmdChave = Nothing
                    ' Codigo_Pesquisado must be set first so that Localizar reloads this same
                    ' note.
                    Codigo_Pesquisado = lbl_Cod.Text
                    Localizar()

                    Call btn_Consulta_ReciboNFE_Click(Me, New System.EventArgs())

                    ' The status passed here is the first three characters of ed_Status_NFE, read
                    ' after the receipt query has run.
                    Call Atualiza_Chave_Lancamento_Serie(txt_SerieNF.Text, _
                                                         ed_Documento.Text, _
                                                         ChaveNFe, _
                                                         Mid(ed_Status_NFE.Text, 1, 3), _
                                                         CStr(Codigo_Empresa), _
                                                         ed_Filial.Text)

                    Call Atualiza_Status_Lancamento_Serie(txt_SerieNF.Text, _
                                                          ed_Documento.Text, _
                                                          Mid(ed_Status_NFE.Text, 1, 3), _
                                                          CStr(Codigo_Empresa), _
                                                          ed_Filial.Text)


                    ' The MD5 is recorded last, after every write to TBL_NOTAS_EMITIDAS.
                    Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

                    frm_Principal.st_Status.Text = "Pronto."
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the rule-based observation text to txt_OBS, with a space when text is already there,
    ''' and saves it to DS_OBS. For example, "Entrega" plus rule text "X" becomes "Entrega X".
    ''' </summary>
    Public Sub Gerar_Mensagem_Regra()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If

            If Trim(txt_OBS.Text) <> "" Then
                txt_OBS.Text = txt_OBS.Text & " " & Get_Regra_OBS_NF(lbl_Cod.Text, "", 2)
            Else
                txt_OBS.Text = Get_Regra_OBS_NF(lbl_Cod.Text, txt_OBS.Text, 2)
            End If

            ' Each single quote is doubled so the text cannot close the SQL literal early.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS =  '" & Replace(txt_OBS.Text, "'", "''") & "' WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

            Call GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_TabelaContabil_Click(sender As Object, e As EventArgs) Handles btn_TabelaContabil.Click
        Try
            ' frm_Nome is set before the search form opens, so the name is ready when that form
            ' runs.
            frm_Nome = Me.Name & "_Tabela_Contabil"
            Centra_Pesquisa(frm_PesqTabela_Contabil, "frm_Outras_Notas")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_TabelaContabil_GotFocus(sender As Object, e As EventArgs) Handles txt_TabelaContabil.GotFocus
        Call ComFocus(txt_TabelaContabil, "Tabela Contábil.", 1)
    End Sub

    Private Sub txt_TabelaContabil_LostFocus(sender As Object, e As EventArgs) Handles txt_TabelaContabil.LostFocus
        Call SemFocus(txt_TabelaContabil, 1)
    End Sub

    Private Sub txt_TabelaContabil_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_TabelaContabil.KeyPress
        ' The typed key is replaced by whatever character Numeros returns for its code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_TabelaContabil_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_TabelaContabil.KeyDown
        Try
            ' The search key opens the same lookup as the button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_TabelaContabil_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed accounting-table code, allowing only rows whose multiple-accounting
    ''' method is 0 or 1. A match fills the description label and clears the error. No match shows
    ''' an error and cancels validation, which keeps focus in the box. Non-numeric text, including
    ''' empty text, clears both the label and the error. Text equal to txt_DescCampo is skipped.
    ''' </summary>
    Private Sub txt_TabelaContabil_Validating(sender As Object, e As CancelEventArgs) Handles txt_TabelaContabil.Validating
        Try
            If txt_TabelaContabil.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_TabelaContabil.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela Contábil."
                System.Windows.Forms.Application.DoEvents()

                Dim Sql As String
                Dim Rst As New Recordset

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Sql = "SELECT " & _
                      "DS_TABELA_CONTABIL " & _
                      "FROM DBO.TBL_CONTABIL_TABELA_CONTABIL " & _
                      "WHERE CD_TABELA_CONTABIL = " & txt_TabelaContabil.Text & " " & _
                      "AND (NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 0 OR NR_METODO_USO_MULTIPLA_CONTABILIZACAO = 1) "

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)

                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_TabelaContabil.Text = Rst.Fields!DS_TABELA_CONTABIL.Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "")
                End If

                Rst.Close()
                Rst = Nothing

            Else
                lbl_TabelaContabil.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_TabelaContabil, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
