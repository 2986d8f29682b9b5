' Copies the note shown on the form into a new note: one header row in TBL_NOTAS_EMITIDAS, then
' its item rows and its message rows, all read from the source by the code in lbl_Cod and written
' under the new code kept in Codigo_Pesquisado. The copying happens between
' Procedures.Transacao_Iniciar and Procedures.Transacao_Finalizar, and the status bar of
' frm_Principal is updated before each phase. Once the new note exists, totals are recomputed and,
' after the transaction is finalised, the per-item tax calculation is rerun on the copy. Any
' exception cancels the transaction, closes the open recordset and is passed to Trata_Erros.
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Campos"

#End Region
#Region "Rotinas"
    ''' <summary>
    ''' Works on whatever note lbl_Cod currently shows, so a note must be loaded first. Every later
    ''' step after the header insert depends on Codigo_Pesquisado, which is set partway through the
    ''' procedure.
    ''' </summary>
    Private Sub Copiar_Registro()
        ' Declared outside the Try so the Catch block can still see it and close it if it is open
        ' when an error occurs.
        Dim Rst As ADODB.Recordset = Nothing
        Try

            ' An empty or non-numeric label means no note is loaded. The check also guarantees
            ' that every WHERE clause below, which concatenates lbl_Cod.Text directly, receives a
            ' number.
            If IsNumeric(Me.lbl_Cod.Text) = False Then
                MsgBox("Nenhum Registro Carregado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub
            End If

            ' When this call returns False, the procedure stops before asking for confirmation and
            ' before any transaction is opened.
            If Not Funcoes.Get_Entidade_Inativa(Me.txt_Entidade.Text, Me.Name) Then Exit Sub

            ' Answering No leaves the database untouched, because nothing has been written yet.
            If MsgBox("Confirma Copiar Registro Atual?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            ' If the transaction cannot be started, the procedure exits without writing. Every
            ' insert below, up to Transacao_Finalizar, is issued after this point.
            If Not Procedures.Transacao_Iniciar(Me) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."

            ' Lets the status bar text repaint before the long-running SQL blocks the UI thread.
            Application.DoEvents()

            ' Copies the single source header row with an INSERT ... SELECT. CD_STATUS and
            ' CD_ORIGEM_DADOS are forced to the literal 1 whatever the source held, both user
            ' columns become Codigo_Usuario, and both date columns become GETDATE(); every other
            ' column is copied verbatim. CD_NOTA is left out, so the database assigns the new key.
            ' The two column lists are matched by position, so any column added or removed must
            ' change at the same place in both. If the source code matches no row, zero rows are
            ' inserted and no error is raised here.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS " & _
                                      "(CD_EMPRESA, " & _
                                      "CD_FILIAL, " & _
                                      "CD_ENTIDADE, " & _
                                      "CD_TIPODOCUMENTO, " & _
                                      "CD_TRANSPORTADOR, " & _
                                      "CD_CARTEIRA, " & _
                                      "CD_FORMA_PAGAMENTO, " & _
                                      "CD_FRETE, " & _
                                      "CD_STATUS, " & _
                                      "CD_VENDEDOR, " & _
                                      "CD_USUARIO, " & _
                                      "CD_USUARIOAT, " & _
                                      "DS_LOCAL_EMBARQUE_EXPORTACAO, " & _
                                      "DS_UF_EMBARQUE_EXPORTACAO, " & _
                                      "DT_EMISSAO, " & _
                                      "DT_LANCAMENTO, " & _
                                      "DS_ESPECIE, " & _
                                      "DS_MARCA, " & _
                                      "DS_OBS, " & _
                                      "DT_CADASTRO, " & _
                                      "DT_ATUALIZACAO, " & _
                                      "NR_PLACA, " & _
                                      "NR_QUANTIDADE, " & _
                                      "NR_PESO_BRUTO, " & _
                                      "NR_PESO_LIQUIDO, " & _
                                      "NR_ITENS, " & _
                                      "VL_FRETE, " & _
                                      "VL_SEGURO, " & _
                                      "VL_OUTRAS, " & _
                                      "VL_DESCONTO, " & _
                                      "CD_VEICULO, " & _
                                      "NR_FINALIDADE_NFE, " & _
                                      "NR_TIPO_NFE, " & _
                                      "CD_SINTEGRA, " & _
                                      "CD_SERIE_NF, " & _
                                      "VL_FRETE_FOB, " & _
                                      "CD_TRANSPORTADOR_REDESPACHO, " & _
                                      "CD_ORIGEM_DADOS, " & _
                                      "VL_ICMS_TOTAL_FCP_UF_DEST, " & _
                                      "VL_ICMS_TOTAL_UF_DEST, " & _
                                      "VL_ICMS_TOTAL_UF_REMET, " & _
                                      "NR_IND_PRES, " & _
                                      "NR_DESTINO_OPERACAO, " & _
                                      "VL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                      "VL_DIFERIMENTO_IBS_ESTADUAL," & _
                                      "VL_DIFERIMENTO_CBS )" & _
                                    "SELECT " & _
                                           "CD_EMPRESA, " & _
                                           "CD_FILIAL, " & _
                                           "CD_ENTIDADE, " & _
                                           "CD_TIPODOCUMENTO, " & _
                                           "CD_TRANSPORTADOR, " & _
                                           "CD_CARTEIRA, " & _
                                           "CD_FORMA_PAGAMENTO, " & _
                                           "CD_FRETE, " & _
                                           "1, " & _
                                           "CD_VENDEDOR, " & _
                                           Codigo_Usuario & ", " & _
                                           Codigo_Usuario & ", " & _
                                           "DS_LOCAL_EMBARQUE_EXPORTACAO, " & _
                                           "DS_UF_EMBARQUE_EXPORTACAO, " & _
                                           "DT_EMISSAO, " & _
                                           "DT_LANCAMENTO, " & _
                                           "DS_ESPECIE, " & _
                                           "DS_MARCA, " & _
                                           "DS_OBS, " & _
                                           "GETDATE(), " & _
                                           "GETDATE(), " & _
                                           "NR_PLACA, " & _
                                           "NR_QUANTIDADE, " & _
                                           "NR_PESO_BRUTO, " & _
                                           "NR_PESO_LIQUIDO, " & _
                                           "NR_ITENS, " & _
                                           "VL_FRETE, " & _
                                           "VL_SEGURO, " & _
                                           "VL_OUTRAS, " & _
                                           "VL_DESCONTO, " & _
                                           "CD_VEICULO, " & _
                                           "NR_FINALIDADE_NFE, " & _
                                           "NR_TIPO_NFE, " & _
                                           "CD_SINTEGRA, " & _
                                           "CD_SERIE_NF, " & _
                                           "VL_FRETE_FOB, " & _
                                           "CD_TRANSPORTADOR_REDESPACHO, " & _
                                           "1, " & _
                                           "VL_ICMS_TOTAL_FCP_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_DEST, " & _
                                           "VL_ICMS_TOTAL_UF_REMET, " & _
                                           "NR_IND_PRES, " & _
                                           "NR_DESTINO_OPERACAO, " & _
                                           "VL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                           "VL_DIFERIMENTO_IBS_ESTADUAL," & _
                                           "VL_DIFERIMENTO_CBS " & _
                                    "FROM DBO.TBL_NOTAS_EMITIDAS " & _
                                    "WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")

            ' Read right after the header insert and before any other insert. The value is then
            ' used as CD_NOTA for the items, the messages, the totals procedure, the flag update
            ' and the tax recalculation. Example: copying note 150 may give 151, and every later
            ' statement targets 151.
            Codigo_Pesquisado = Funcoes.Busca_Identity("TBL_NOTAS_EMITIDAS")

            ' Called with a filter clause such as "CD_NOTA = 151" plus the table name. The same
            ' call is repeated after each later change to that table's rows for the new note.
            Procedures.GravarMD5(String.Format("CD_NOTA = {0}", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS")

            Rst = New ADODB.Recordset

            Rst.ActiveConnection = cnBanco

            ' A client-side cursor makes RecordCount return the real row count, which the check
            ' below relies on. A server-side forward-only cursor reports -1.
            Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."

            Application.DoEvents()

            Dim Sql As String

            With Rst
                ' A State of 1 means the recordset is open; it is closed so it can be reopened
                ' with the new SQL.
                If .State = 1 Then .Close()

                ' Lists the items of the source note. Only their CD_ITEM values are used to drive
                ' the per-row copy below.
                Sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                      "WHERE CD_NOTA = " & Me.lbl_Cod.Text

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)

                Sql = String.Empty

                ' With no items, the loop and the items-table GravarMD5 are both skipped, and the
                ' procedure continues with the messages.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' Each pass copies exactly one source item, chosen by source CD_NOTA and
                        ' the current CD_ITEM, and replaces CD_NOTA with Codigo_Pesquisado. The
                        ' users become Codigo_Usuario and the dates become GETDATE(). CD_ITEM is
                        ' kept unchanged. Example: items 1, 2 and 3 of note 150 become items 1, 2
                        ' and 3 of note 151. As with the header, both column lists must stay
                        ' aligned by position.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                        "(CD_NOTA, " &
                                        "CD_ITEM, " &
                                        "CD_MATERIAL, " &
                                        "CD_CME, " &
                                        "CD_VENDEDOR, " &
                                        "CD_USUARIO, " &
                                        "CD_USUARIOAT, " &
                                        "DS_MATERIAL, " &
                                        "DS_UNIDADE, " &
                                        "DS_SITTRIBUTARIA, " &
                                        "DS_NATUREZA, " &
                                        "DS_CFOP, " &
                                        "DS_CME, " &
                                        "NR_QUANTIDADE, " &
                                        "VL_UNITARIO, " &
                                        "VL_TOTAL, " &
                                        "Al_ICMS, " &
                                        "Al_ICMS_SUBST, " &
                                        "AL_MARGEM_SUBST, " &
                                        "AL_IPI, " &
                                        "AL_PIS, " &
                                        "AL_COFINS, " &
                                        "PR_REDUCAO, " &
                                        "PR_COMISSAO, " &
                                        "PR_DESCONTO, " &
                                        "VL_BASE_ICMS, " &
                                        "VL_BASE_ICMS_SUBST, " &
                                        "VL_ICMS, " &
                                        "VL_ICMS_SUBST, " &
                                        "VL_BASE_IPI, " &
                                        "Vl_IPI, " &
                                        "Vl_PIS, " &
                                        "Vl_COFINS, " &
                                        "VL_COMISSAO, " &
                                        "VL_DESCONTO_ITEM, " &
                                        "VL_FRETE, " &
                                        "VL_SEGURO, " &
                                        "VL_OUTRAS, " &
                                        "VL_DESCONTO_RATEADO, " &
                                        "DT_CADASTRO, " &
                                        "DT_ATUALIZACAO, " &
                                        "VL_PRE_EMPREGO, " &
                                        "CD_LOTE, " &
                                        "VL_ROYALTIE, " &
                                        "DS_INFO_ADICIONAL_NFE, " &
                                        "DS_MOTIVO_VL_UNITARIO, " &
                                        "CD_TIPO_EMBALAGEM, " &
                                        "VL_BC_ICMS_UF_DEST, " & _
                                        "PR_ICMS_FCP_UF_DEST, " & _
                                        "PR_ICMS_INTERNA_UF_DEST, " & _
                                        "PR_ICMS_INTEREST_UFS_ENVOL, " & _
                                        "PR_ICMS_PARTILHA, " & _
                                        "VL_ICMS_RELATIVO_FCP_UF_DEST, " & _
                                        "VL_ICMS_UF_DEST, " & _
                                        "VL_ICMS_UF_REMET, " & _
                                        "AL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                        "VL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                        "AL_DIFERIMENTO_IBS_ESTADUAL," & _
                                        "VL_DIFERIMENTO_IBS_ESTADUAL," & _
                                        "AL_DIFERIMENTO_CBS," & _
                                        "VL_DIFERIMENTO_CBS )" & _
                                        "SELECT    " &
                                        Codigo_Pesquisado & ", " &
                                        "CD_ITEM, " &
                                        "CD_MATERIAL, " &
                                        "CD_CME, " &
                                        "CD_VENDEDOR, " &
                                        Codigo_Usuario & ", " &
                                        Codigo_Usuario & ", " &
                                        "DS_MATERIAL, " &
                                        "DS_UNIDADE, " &
                                        "DS_SITTRIBUTARIA, " &
                                        "DS_NATUREZA, " &
                                        "DS_CFOP, " &
                                        "DS_CME, " &
                                        "NR_QUANTIDADE, " &
                                        "VL_UNITARIO, " &
                                        "VL_TOTAL, " &
                                        "Al_ICMS, " &
                                        "Al_ICMS_SUBST, " &
                                        "AL_MARGEM_SUBST, " &
                                        "AL_IPI, " &
                                        "AL_PIS, " &
                                        "AL_COFINS, " &
                                        "PR_REDUCAO, " &
                                        "PR_COMISSAO, " &
                                        "PR_DESCONTO, " &
                                        "VL_BASE_ICMS, " &
                                        "VL_BASE_ICMS_SUBST, " &
                                        "VL_ICMS, " &
                                        "VL_ICMS_SUBST, " &
                                        "VL_BASE_IPI, " &
                                        "Vl_IPI, " &
                                        "Vl_PIS, " &
                                        "Vl_COFINS, " &
                                        "VL_COMISSAO, " &
                                        "VL_DESCONTO_ITEM, " &
                                        "VL_FRETE, " &
                                        "VL_SEGURO, " &
                                        "VL_OUTRAS, " &
                                        "VL_DESCONTO_RATEADO, " &
                                        "GETDATE(), " &
                                        "GETDATE(), " &
                                        "VL_PRE_EMPREGO, " &
                                        "CD_LOTE, " &
                                        "VL_ROYALTIE, " &
                                        "DS_INFO_ADICIONAL_NFE, " &
                                                       "DS_MOTIVO_VL_UNITARIO, " & _
                                                       "CD_TIPO_EMBALAGEM, " & _
                                                       "VL_BC_ICMS_UF_DEST, " & _
                                                       "PR_ICMS_FCP_UF_DEST, " & _
                                                       "PR_ICMS_INTERNA_UF_DEST, " & _
                                                       "PR_ICMS_INTEREST_UFS_ENVOL, " & _
                                                       "PR_ICMS_PARTILHA, " & _
                                                       "VL_ICMS_RELATIVO_FCP_UF_DEST, " & _
                                                       "VL_ICMS_UF_DEST, " & _
                                                       "VL_ICMS_UF_REMET, " & _
                                                       "AL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                                       "VL_DIFERIMENTO_IBS_MUNICIPAL," & _
                                                       "AL_DIFERIMENTO_IBS_ESTADUAL," & _
                                                       "VL_DIFERIMENTO_IBS_ESTADUAL," & _
                                                       "AL_DIFERIMENTO_CBS," & _
                                                       "VL_DIFERIMENTO_CBS " & _
                                                       "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                                                       "WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ") AND (CD_ITEM = " & Rst.Fields("CD_ITEM").Value & ")")


                        ' Without this the loop would never reach EOF and would insert the same
                        ' item again and again.
                        .MoveNext()
                    Loop

                    ' Runs only when at least one item was copied.
                    Procedures.GravarMD5(String.Format("CD_NOTA = {0}", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS_ITENS")
                End If
                If .State = 1 Then .Close()
            End With

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Mensagens."

            Application.DoEvents()

            ' A single set-based copy of all message rows for the source note under the new code.
            ' A note without messages simply inserts nothing.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_MENSAGENS " & _
                                      "(CD_NOTA, " & _
                                      "CD_MENSAGEM, " & _
                                      "DS_MENSAGEM)" & _
                                      "SELECT    " & _
                                       Codigo_Pesquisado & ", " & _
                                       "CD_MENSAGEM, " & _
                                       "DS_MENSAGEM " & _
                                       "FROM DBO.TBL_NOTAS_EMITIDAS_MENSAGENS " & _
                                       "WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")

            ' Runs against the new note only after its items and messages exist, and before the
            ' totals are recomputed. The same literal 2 is passed here and in the later calls.
            Funcoes.Verifica_Regra_Impostos(Me, Codigo_Pesquisado, 2)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."

            Application.DoEvents()

            ' Receives the new code and runs after all item rows are in place, so it works on the
            ' complete copied set.
            ConexaoBd.CnBanco.Execute("SP_TOTAL_NOTAS_EMITIDAS " & Codigo_Pesquisado)

            ' Called before X_Estoque_Futuro is tested, on the form that still holds the source
            ' note.
            Get_Dados_Tipo_Documento()

            ' Only when the flag is True is the new header updated. Because this changes the
            ' header row, its GravarMD5 is repeated right after.
            If X_Estoque_Futuro = True Then

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados do Cabeçalho."

                Application.DoEvents()

                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS " & _
                                          "SET X_ESTOQUE_FUTURO = 1 " & _
                                          "WHERE CD_NOTA = " & Codigo_Pesquisado)

                Procedures.GravarMD5(String.Format("CD_NOTA = {0}", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS")
            End If

            ' If finalising fails, the procedure exits quietly. No success message appears, and
            ' neither the tax recalculation nor Localizar runs.
            If Not Procedures.Transacao_Finalizar(Me) Then Exit Sub

            ' The filter text here ends with a trailing space, unlike the calls made inside the
            ' transaction.
            Procedures.GravarMD5(String.Format("CD_NOTA = {0} ", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS")

            'REFAZER AS REGRAS DE IMPOSTOS
            Rst = Nothing

            ' A fresh recordset for the second pass, configured the same way as the first so that
            ' RecordCount can be trusted.
            Rst = New ADODB.Recordset

            Rst.ActiveConnection = cnBanco

            Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            With Rst
                If .State = 1 Then .Close()

                ' Reads the source note's items, not the copy's. Because CD_ITEM was copied
                ' one-to-one, the source list gives exactly the item codes that now exist under
                ' Codigo_Pesquisado.
                Sql = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                      "WHERE CD_NOTA = " & Me.lbl_Cod.Text

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then
                    Do While Not .EOF

                        ' Recomputes taxes item by item on the new note, pairing Codigo_Pesquisado
                        ' with each copied CD_ITEM.
                        Funcoes.Regra_Calculo_Impostos(Me, Codigo_Pesquisado, .Fields("CD_ITEM").Value, 2)

                        .MoveNext()
                    Loop

                    ' Runs once after all items are recalculated, and only when the note has
                    ' items.
                    Funcoes.Verifica_Regra_Impostos(Me, Codigo_Pesquisado, 2)

                End If
                If .State = 1 Then .Close()
            End With

            ' Unlike the call inside the first item loop, this one runs even when the note had no
            ' items.
            Procedures.GravarMD5(String.Format("CD_NOTA = {0} ", Codigo_Pesquisado), "TBL_NOTAS_EMITIDAS_ITENS")

            MsgBox("Cópia Efetuada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)

            ' Reached only after every step has succeeded and the user has dismissed the success
            ' message.
            Me.Localizar()

            ' The error path never reaches this line, so after a failure the status bar keeps the
            ' last "Aguarde..." text.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Each cleanup step has its own Try with an empty Catch, so a failure while cancelling
            ' does not stop the recordset from closing or the error from being reported.
            Try
                Transacao_Cancelar(Me)
            Catch : End Try
            Try
                If Rst IsNot Nothing AndAlso Rst.State = 1 Then Rst.Close()
            Catch : End Try
            ' The method name is added so the report shows which routine failed; the form name is
            ' passed separately.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & _
                        System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

            Exit Sub
        End Try
    End Sub
#End Region
End Class
