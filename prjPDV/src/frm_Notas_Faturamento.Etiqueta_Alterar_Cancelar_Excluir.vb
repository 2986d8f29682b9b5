' Prints labels for a billing note and handles editing, reverting and deleting that note on this
' form. Relatorio_Etiqueta saves the record when needed and clears the current user's rows in a
' temporary label table. It then copies rows from a label view into that table once per requested
' label and passes a record-and-user filter plus a layout name to the shared report routines.
' Alterar runs status, cancellation and date checks before switching the buttons to edit mode,
' while Cancelar reloads the stored record or clears the form. Excluir deletes dependent rows in
' many tables before the note's header row and then resets the form; all four methods send
' exceptions to Trata_Erros with the method name.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"

    ''' <summary>
    ''' X_Volumes selects one of two modes. False copies every view row for the note once per label
    ''' and defaults the quantity to 1. True copies a single view row per label and pre-fills the
    ''' quantity from the volumes field. The two modes also print with different layouts.
    ''' </summary>
    Private Sub Relatorio_Etiqueta(ByVal X_Volumes As Boolean)

        Try

            ' A non-numeric lbl_Cod means the record has no stored code yet. Gravar(0) is called
            ' and the test is repeated, so printing stops when saving did not produce a code.
            If Not IsNumeric(lbl_Cod.Text) Then

                Call Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then

                ' When editing is allowed and the Edit button is disabled, the user is asked
                ' whether to save first. Answering No prints whatever is already stored, because
                ' the label rows are copied from a database view rather than from the form's
                ' controls.
                If btn_Editar.Enabled = False Then

                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        Call Gravar(0)

                    End If

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária."
            Application.DoEvents()

            ' Only rows carrying this user's code are removed, so other users' label data stays
            ' untouched. This runs before the quantity prompt, so the table is already empty for
            ' this user even if the prompt is then cancelled.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NOTAS_FISCAIS_ETIQUETAS WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario)

            Dim X_Quantidade As String = ""

            If Not X_Volumes Then

                X_Quantidade = InputBox("Digite a Quantidade de Etiquetas : ", "Quantidade: ", "1")

            Else

                ' The volumes count is rounded to a whole number for the default, so "3" stays "3"
                ' and 2.6 becomes "3". A blank or non-numeric volumes field makes CDbl throw, and
                ' the error goes to the Catch block.
                X_Quantidade = InputBox("Digite a Quantidade de Etiquetas : ", "Quantidade: ", Format(CDbl(txt_QtdeVolumes.Text), "#0"))

            End If

            ' Cancelling InputBox returns an empty string, which is not numeric, so the method
            ' ends silently. The same happens for zero or negative entries.
            If Not IsNumeric(X_Quantidade) Then Exit Sub

            If CDbl(X_Quantidade) <= 0 Then Exit Sub

            ' Quantities above 9999 are refused with a message. Smaller values go on to the insert
            ' loops.
            If CDbl(X_Quantidade) > 9999 Then

                MsgBox("O Máximo de Etiquetas Permitida é [9999].", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Exit Sub

            End If

            ' The wait cursor and loading indicator stay up only while the insert loops run. They
            ' are cleared again before the print settings form opens.
            Call Loading_Inicia()
            Cursor.Current = Cursors.WaitCursor

            If Not X_Volumes Then

                ' The Double bound is converted to the Integer loop variable using banker's
                ' rounding. An entry of "3" runs indexes 0 to 2, and "2.5" gives a bound of 1.5,
                ' which rounds to 2, so it also runs three times.
                For ind As Integer = 0 To CDbl(X_Quantidade) - 1

                    ' The status text is refreshed and DoEvents is called on every pass, so the
                    ' window keeps repainting during long loops. This also lets other UI events
                    ' run in between.
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Dados das Etiquetas."
                    Application.DoEvents()

                    ' Each pass copies every view row for this CD_LANCAMENTO. A note with 4 rows
                    ' in the view and a quantity of 2 therefore yields 8 label rows. The current
                    ' user code goes into the SELECT list as a literal value so that it fills
                    ' CD_USUARIO.
                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NOTAS_FISCAIS_ETIQUETAS (CD_LANCAMENTO, " &
                                              "    CD_USUARIO, " &
                                              "        CD_ENTIDADE, " &
                                              "DS_FANTASIA_ENTIDADE, " &
                                              "NR_DDD_ENTIDADE, " &
                                              "DS_ENTIDADE, " &
                                              "NR_TELEFONE_ENTIDADE, " &
                                              "CD_ITEM, " &
                                              "CD_MATERIAL, " &
                                              "DS_MATERIAL, " &
                                              "DT_EMISSAO, " &
                                              "NR_DOCUMENTO, " &
                                              "DS_FILIAL, " &
                                              "DS_LOGOMARCA_FILIAL, " &
                                              "DS_ENDERECO_FILIAL, " &
                                              "DS_BAIRRO_FILIAL, " &
                                              "DS_LETRA_FILIAL, " &
                                              "NR_CEP_FILIAL, " &
                                              "NR_NUMERO_FILIAL, " &
                                              "DS_COMPLEMENTO_FILIAL, " &
                                              "NR_CPFCNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "DS_CIDADE_FILIAL, " &
                                              "DS_UF_FILIAL, " &
                                              "DS_ENDERECO_ENTIDADE, " &
                                              "DS_BAIRRO_ENTIDADE, " &
                                              "DS_LETRA_ENTIDADE, " &
                                              "NR_CEP_ENTIDADE, " &
                                              "NR_NUMERO_ENTIDADE, " &
                                              "DS_COMPLEMENTO_ENTIDADE, " &
                                              "NR_CPFCNPJ_ENTIDADE, " &
                                              "NR_IE_ENTIDADE, " &
                                              "DS_CIDADE_ENTIDADE, " &
                                              "DS_UF_ENTIDADE, " &
                                              "DS_GRUPO, " &
                                              "DS_SUBGRUPO)" &
                                              "SELECT " &
                                              "                                      CD_LANCAMENTO, " & Variaveis.Codigo_Usuario & ", " &
                                              "CD_ENTIDADE, " &
                                              "DS_FANTASIA_ENTIDADE, " &
                                              "NR_DDD_ENTIDADE, " &
                                              "DS_ENTIDADE, " &
                                              "NR_TELEFONE_ENTIDADE, " &
                                              "CD_ITEM, " &
                                              "CD_MATERIAL, " &
                                              "DS_MATERIAL, " &
                                              "DT_EMISSAO, " &
                                              "NR_DOCUMENTO, " &
                                              "DS_FILIAL, " &
                                              "DS_LOGOMARCA_FILIAL, " &
                                              "DS_ENDERECO_FILIAL, " &
                                              "DS_BAIRRO_FILIAL, " &
                                              "DS_LETRA_FILIAL, " &
                                              "NR_CEP_FILIAL, " &
                                              "NR_NUMERO_FILIAL, " &
                                              "DS_COMPLEMENTO_FILIAL, " &
                                              "NR_CPFCNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "DS_CIDADE_FILIAL, " &
                                              "DS_UF_FILIAL, " &
                                              "DS_ENDERECO_ENTIDADE, " &
                                              "DS_BAIRRO_ENTIDADE, " &
                                              "DS_LETRA_ENTIDADE, " &
                                              "NR_CEP_ENTIDADE, " &
                                              "NR_NUMERO_ENTIDADE, " &
                                              "DS_COMPLEMENTO_ENTIDADE, " &
                                              "NR_CPFCNPJ_ENTIDADE, " &
                                              "NR_IE_ENTIDADE, " &
                                              "DS_CIDADE_ENTIDADE, " &
                                              "DS_UF_ENTIDADE, " &
                                              "DS_GRUPO, " &
                                              "DS_SUBGRUPO " &
                                              "FROM DBO.SEL_NOTAS_FATURAMENTO_ETIQUETAS " &
                                              "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                Next

            Else

                ' This loop uses the same quantity conversion as the first loop.
                For ind As Integer = 0 To CDbl(X_Quantidade) - 1

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Dados das Etiquetas."
                    Application.DoEvents()

                    ' TOP 1 limits each pass to a single view row. A quantity of 3 therefore
                    ' yields exactly 3 label rows, however many rows the note has in the view. The
                    ' query has no ORDER BY, so it does not decide which row is taken.
                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NOTAS_FISCAIS_ETIQUETAS (CD_LANCAMENTO, " &
                                              "    CD_USUARIO, " &
                                              "        CD_ENTIDADE, " &
                                              "DS_FANTASIA_ENTIDADE, " &
                                              "NR_DDD_ENTIDADE, " &
                                              "DS_ENTIDADE, " &
                                              "NR_TELEFONE_ENTIDADE, " &
                                              "CD_ITEM, " &
                                              "CD_MATERIAL, " &
                                              "DS_MATERIAL, " &
                                              "DT_EMISSAO, " &
                                              "NR_DOCUMENTO, " &
                                              "DS_FILIAL, " &
                                              "DS_LOGOMARCA_FILIAL, " &
                                              "DS_ENDERECO_FILIAL, " &
                                              "DS_BAIRRO_FILIAL, " &
                                              "DS_LETRA_FILIAL, " &
                                              "NR_CEP_FILIAL, " &
                                              "NR_NUMERO_FILIAL, " &
                                              "DS_COMPLEMENTO_FILIAL, " &
                                              "NR_CPFCNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "DS_CIDADE_FILIAL, " &
                                              "DS_UF_FILIAL, " &
                                              "DS_ENDERECO_ENTIDADE, " &
                                              "DS_BAIRRO_ENTIDADE, " &
                                              "DS_LETRA_ENTIDADE, " &
                                              "NR_CEP_ENTIDADE, " &
                                              "NR_NUMERO_ENTIDADE, " &
                                              "DS_COMPLEMENTO_ENTIDADE, " &
                                              "NR_CPFCNPJ_ENTIDADE, " &
                                              "NR_IE_ENTIDADE, " &
                                              "DS_CIDADE_ENTIDADE, " &
                                              "DS_UF_ENTIDADE, " &
                                              "DS_GRUPO, " &
                                              "DS_SUBGRUPO)" &
                                              "SELECT " &
                                              " TOP 1 " &
                                              "                        CD_LANCAMENTO, " & Variaveis.Codigo_Usuario & ", " &
                                              "CD_ENTIDADE, " &
                                              "DS_FANTASIA_ENTIDADE, " &
                                              "NR_DDD_ENTIDADE, " &
                                              "DS_ENTIDADE, " &
                                              "NR_TELEFONE_ENTIDADE, " &
                                              "CD_ITEM, " &
                                              "CD_MATERIAL, " &
                                              "DS_MATERIAL, " &
                                              "DT_EMISSAO, " &
                                              "NR_DOCUMENTO, " &
                                              "DS_FILIAL, " &
                                              "DS_LOGOMARCA_FILIAL, " &
                                              "DS_ENDERECO_FILIAL, " &
                                              "DS_BAIRRO_FILIAL, " &
                                              "DS_LETRA_FILIAL, " &
                                              "NR_CEP_FILIAL, " &
                                              "NR_NUMERO_FILIAL, " &
                                              "DS_COMPLEMENTO_FILIAL, " &
                                              "NR_CPFCNPJ_FILIAL, " &
                                              "NR_IE_FILIAL, " &
                                              "DS_CIDADE_FILIAL, " &
                                              "DS_UF_FILIAL, " &
                                              "DS_ENDERECO_ENTIDADE, " &
                                              "DS_BAIRRO_ENTIDADE, " &
                                              "DS_LETRA_ENTIDADE, " &
                                              "NR_CEP_ENTIDADE, " &
                                              "NR_NUMERO_ENTIDADE, " &
                                              "DS_COMPLEMENTO_ENTIDADE, " &
                                              "NR_CPFCNPJ_ENTIDADE, " &
                                              "NR_IE_ENTIDADE, " &
                                              "DS_CIDADE_ENTIDADE, " &
                                              "DS_UF_ENTIDADE, " &
                                              "DS_GRUPO, " &
                                              "DS_SUBGRUPO " &
                                              "FROM DBO.SEL_NOTAS_FATURAMENTO_ETIQUETAS " &
                                              "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                Next

            End If

            Cursor.Current = Cursors.Default
            Call Loading_Fim()

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' The shared frm_Chamou value is set to this form's name plus "_Etiqueta" before the
            ' print settings form is centered. Any code reading it from that point on sees this
            ' caller.
            Variaveis.frm_Chamou = Me.Name & "_Etiqueta"

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The report filter uses the same CD_LANCAMENTO and CD_USUARIO the rows were inserted under.
            Variaveis.Ds_Formula_Relatorio = "{TMP_NOTAS_FISCAIS_ETIQUETAS.CD_LANCAMENTO} = " & lbl_Cod.Text & " AND {TMP_NOTAS_FISCAIS_ETIQUETAS.CD_USUARIO} = " & Variaveis.Codigo_Usuario

            ' Both layouts share the filter above. Only the layout file and the title depend on
            ' the mode.
            If Not X_Volumes Then

                Call Centra_Relatorio("rel_Etiqueta_Nota_Fiscal.lay", "ETIQUETA NOTA FISCAL.", "Etiqueta Nota Fiscal", False, 0)

            Else

                Call Centra_Relatorio("rel_Etiqueta_Nota_Fiscal_Volumes.lay", "ETIQUETA NOTA FISCAL.", "Etiqueta Nota Fiscal - Volumes NF", False, 0)

            End If

        Catch ex As Exception

            ' On failure only the cursor is reset here before the error is reported.
            Cursor.Current = Cursors.Default

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The guards run in a fixed order: NF-e status text, NFS-e cancellation flag, Edit button
    ''' state, note status, and then the allowed-days check. Only when all of them pass are the
    ''' buttons switched into edit mode.
    ''' </summary>
    Private Sub Alterar()

        Try

            ' Only the first three characters of the status text are compared. According to the
            ' messages, 101 marks a cancelled NF-e and 301 or 302 a denied one.
            If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then

                MsgBox("Não é Possível Alterar uma NF-e Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Exit Sub

            ElseIf Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then

                MsgBox("Não é Possível Alterar uma NF-e Denegada.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Exit Sub

            ElseIf IsNumeric(lbl_Cod.Text) AndAlso X_Serie_NFSE = True Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Situação da NFS-e."
                Application.DoEvents()

                ' This database lookup runs only for a saved record on an NFS-e series. It reads
                ' X_CANCELAMENTO_NFSE from the note's header row and blocks editing when that
                ' value equals True. The status bar is reset before leaving because it was changed
                ' just above.
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_CANCELAMENTO_NFSE", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False) = True Then

                    MsgBox("Não é Possível Alterar uma NFS-e Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                    frm_Principal.st_Status.Text = "Pronto."

                    Exit Sub

                End If

            End If

            ' A disabled Edit button ends the method without a message.
            If btn_Editar.Enabled = False Then Exit Sub

            ' The status text is compared with numbers, so VB converts it implicitly. Text that
            ' cannot be converted throws and is reported through the Catch block. According to the
            ' message, 2 and 99 mean finalized or invoiced.
            If ed_Status.Text = 2 Or ed_Status.Text = 99 Then

                MsgBox("Atenção... Nota Fiscal Nr. " & ed_Documento.Text & " FINALIZADA OU FATURADA." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", vbExclamation + vbOKOnly, My.Application.Info.Title)

                Exit Sub

            End If

            ' The registration date is passed to Verifica_Dias_Alterar_Dados, and a False result
            ' stops editing. Any message for that case comes from that routine.
            If Verifica_Dias_Alterar_Dados(Me, lbl_DtCadastro.Text) = False Then Exit Sub

            ' Controla_Botoes(3) is reached only after every check above has passed.
            Call Controla_Botoes(3)

            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Cancelar()

        Try

            ' A saved record is reloaded from the database through Localizar using
            ' Codigo_Pesquisado. This replaces any unsaved changes shown on screen.
            If IsNumeric(lbl_Cod.Text) Then

                Codigo_Pesquisado = lbl_Cod.Text

                Call Localizar()

            Else

                ' An unsaved record has nothing to reload. The form goes through Type_Cast
                ' instead, and the buttons are reset with Controla_Botoes(1).
                Call Type_Cast(Me)

                Call Controla_Botoes(1)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Excluir()

        Try

            ' These guards run before any prompt. A disabled Delete button or a True result from
            ' the period check for the company, branch and emission date ends the method silently.
            If btn_Excluir.Enabled = False Then Exit Sub

            If Get_Situacao_Periodo_Contabil_Fiscal(Variaveis.Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) = True Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then

                ' DefaultButton2 makes No the default answer for this deletion prompt.
                If MsgBox("Confirma Exclusão do Lançamento de Venda Número : " & lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                Codigo_Pesquisado = lbl_Cod.Text

                ' The record is reloaded before the status check. The check therefore uses the
                ' stored status rather than what is on screen, and a reload also replaces unsaved
                ' edits.
                Call Localizar()

                ' This uses the same 2 or 99 status rule as Alterar, applied here to the freshly
                ' loaded value.
                If ed_Status.Text = 2 Or ed_Status.Text = 99 Then

                    MsgBox("ATENÇÃO! STATUS DO LANÇAMENTO NÃO PERMITE EXCLUSÃO!", vbExclamation + vbOKOnly, My.Application.Info.Title)

                    Exit Sub

                End If

                Call Loading_Inicia()

                frm_Principal.st_Status.Text = "Aguarde... Excluindo GNRE."
                Application.DoEvents()

                ' The GNRE row is deleted by its own CD_GNRE, and only when the lookup for this
                ' note returns a numeric code.
                Dim X_CdGnre As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_GNRE", "TBL_NOTAS_FATURAMENTO_GNRE", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(X_CdGnre) Then

                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_GNRE WHERE (CD_GNRE = " & X_CdGnre & ")")

                End If

                frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
                Application.DoEvents()

                ' Rows keyed by this note's code are deleted first, and the header row is deleted
                ' last. Every table that references CD_LANCAMENTO is emptied before the row it
                ' points to is removed.
                Call Deleta_RegTabela("TBL_PEDIDOS_ITENS_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_PEDIDOS_SERVICOS_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_ITENS_NUMEROS_SERIE", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_MENSAGENS", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_CONTRATOS_GESTAO_NOTAS", "CD_LANCAMENTO_FATURAMENTO", lbl_Cod.Text)

                Call Deleta_RegTabela("TBL_NOTAS_FATURAMENTO_CONTRATOS_VINCULADOS", "CD_LANCAMENTO", lbl_Cod.Text)

                ' Library documents are matched both by this form's name and by the note's code.
                Call Deleta_Dados("TBL_BIBLIOTECA_DOCUMENTOS", "(DS_FORM = '" & Me.Name & "' AND CD_REFERENCIA = " & lbl_Cod.Text & ")")

                Call Deleta_Dados("TBL_CUSTOS_DESDOBRADOS", "(CD_LANCAMENTO = " & lbl_Cod.Text & ") AND (CD_ORIGEM = 2)")

                ' CD_CEREAIS has to be read from the header row before that row is deleted below.
                ' When it is numeric, the linked cereal movement row gets CD_STATUS = 1.
                Dim X_Cereais As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_CEREAIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(X_Cereais) Then

                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET CD_STATUS = 1 WHERE (CD_LANCAMENTO = " & X_Cereais & ")")

                End If

                ' Retention rows are deleted only when X_Regra_Pis_Cofins_CSLL is set.
                If X_Regra_Pis_Cofins_CSLL = True Then

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Status Retenção Pis/Cofins/Csll."
                    Application.DoEvents()

                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_RETENCAO_IMPOSTOS_CUMULATIVO WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                End If

                ' The header row goes last. The CD_CEREAIS lookup above depends on it still
                ' existing.
                Call Deleta_Dados("TBL_NOTAS_FATURAMENTO", "(CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                Call Loading_Fim()

            Else

                ' For a record that was never saved, nothing is deleted. The user only confirms
                ' discarding the entry, and No is the default answer.
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            End If

            ' Both branches end by resetting the form with Novo(2) and returning focus to the code
            ' field when it is enabled.
            Call Novo(2)

            If txt_Codigo.Enabled = True Then txt_Codigo.Focus()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

End Class
