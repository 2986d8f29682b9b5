' These routines adjust which note controls can be used, based on the configured series and the
' NFe license flag, and print reports for the current note. Verifica_Serie_NF reads the active
' series row for the typed series, branch and company, then toggles the document-number fields and
' the printed-note and electronic-note control groups. Verifica_Personalizacao_NFE then rewrites
' six of those electronic buttons from the license flag alone. The three report routines share one
' preamble: an unsaved note, whose lbl_Cod is not numeric, is first saved through Gravar(0), and
' the routine stops if there is still no code. Each routine then sets frm_Chamou, passes
' frm_Configuracoes_Impressao to Centra_Pesquisa_Sem_Maximizar and fills Ds_Formula_Relatorio
' before calling Centra_Relatorio.
Imports System.Reflection

Partial Public Class frm_Outras_Notas
    Inherits Form

#Region "Declaração de Funções Locais"
    ''' <summary>
    ''' When no active series row matches, only btn_Nota is enabled and every other control keeps
    ''' its state. A non-numeric ed_Filial makes CLng throw, so execution lands in the Catch and no
    ''' control changes.
    ''' </summary>
    Private Sub Verifica_Serie_NF()
        Dim Qr_Empresa As ADODB.Recordset
        Dim SQL As String
        Try
            ' Returning here keeps CLng(txt_SerieNF.Text) in the query from running on non-numeric
            ' text, and it also skips the database call.
            If IsNumeric(txt_SerieNF.Text) = False Then
                btn_Nota.Enabled = True
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Série NF."
            ' DoEvents lets the status text paint before the query blocks the UI thread.
            Application.DoEvents()

            Qr_Empresa = New ADODB.Recordset
            With Qr_Empresa
                .ActiveConnection = CnBanco
                ' A client-side cursor gives RecordCount a real count, which the test below
                ' depends on; some server-side ADO cursors report -1.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            SQL = "SELECT DS_ESPECIE_NF, X_DIGITACAO_RETROATIVA " &
                  "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = " & CLng(txt_SerieNF.Text) & " AND CD_FILIAL = " & CLng(ed_Filial.Text) &
                  " AND CD_EMPRESA = " & Codigo_Empresa & " AND X_ATIVO = 1"
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Qr_Empresa, SQL)
            SQL = String.Empty
            If Qr_Empresa.RecordCount > 0 Then
                ' The flag is kept outside this method, so other code on the form can read the
                ' retroactive-typing setting of the last series checked.
                X_Digitacao_Retroativa = Qr_Empresa.Fields("X_DIGITACAO_RETROATIVA").Value
                ' Retroactive typing makes the document and NFe number fields editable with a
                ' normal window background, and puts the focus in the document field.
                If X_Digitacao_Retroativa = True Then
                    ed_Documento.Enabled = True
                    ed_Documento.BackColor = SystemColors.Window
                    ed_NFE.Enabled = True
                    ed_NFE.BackColor = SystemColors.Window
                    ed_Documento.Focus()
                Else
                    ' The TAB is queued only while ed_Documento is still enabled, so focus moves
                    ' past a field that is about to be disabled. If the field was already
                    ' disabled, no extra tab is sent.
                    If ed_Documento.Enabled Then SendKeys.Send("{TAB}")
                    ed_Documento.Enabled = False
                    ed_Documento.BackColor = SystemColors.ButtonFace
                    ed_NFE.Enabled = False
                    ed_NFE.BackColor = SystemColors.ButtonFace
                End If

                ' A null species enables btn_Nota only, and the electronic controls keep whatever
                ' state they had.
                If IsDBNull(Qr_Empresa.Fields("DS_ESPECIE_NF").Value) = False Then
                    ' "NF/NFE" is in both lists, so it enables the printed and electronic groups
                    ' together. "NFE" or "NFSE" enables only the electronic group and disables
                    ' btn_Nota. "NF" or "NFS" does the reverse, and any other text disables both
                    ' groups.
                    If (Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NF" Or
                        Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NFS" Or
                        Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NF/NFE") Then
                        btn_Nota.Enabled = True
                    Else
                        btn_Nota.Enabled = False
                    End If
                    If (Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NFE" Or
                        Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NFSE" Or
                        Qr_Empresa.Fields("DS_ESPECIE_NF").Value = "NF/NFE") Then
                        btn_NFE.Enabled = True
                        btn_NFe_VisualizarXML.Enabled = True
                        btn_Consulta_ReciboNFE.Enabled = True
                        btn_ConsultaNFE.Enabled = True
                        btn_Carta_Correcao_Eletronica.Enabled = True
                        btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True

                        txt_Finalidade_NFe.Enabled = True
                        txt_Tipo_NFe.Enabled = True
                        lbl_Finalidade_NFe.Enabled = True
                        btn_Finalidade_NFe.Enabled = True
                        btn_Tipo_NFe.Enabled = True
                    Else
                        btn_NFE.Enabled = False
                        btn_NFe_VisualizarXML.Enabled = False
                        btn_Consulta_ReciboNFE.Enabled = False
                        btn_ConsultaNFE.Enabled = False
                        btn_Carta_Correcao_Eletronica.Enabled = False
                        btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False

                        txt_Finalidade_NFe.Enabled = False
                        txt_Tipo_NFe.Enabled = False
                        lbl_Finalidade_NFe.Enabled = False
                        btn_Finalidade_NFe.Enabled = False
                        btn_Tipo_NFe.Enabled = False
                    End If
                Else
                    btn_Nota.Enabled = True
                End If
            Else
                btn_Nota.Enabled = True
            End If

            ' The recordset is closed on the normal path only; an exception skips straight to
            ' Trata_Erros.
            Qr_Empresa.Close()
            Qr_Empresa = Nothing
            Qr_Empresa = Nothing
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' X_Nfe_Licenca is compared with the literal string "True", so any other text, including an
    ''' empty value, disables the six electronic buttons. The buttons are overwritten whatever
    ''' Verifica_Serie_NF set, while the Finalidade and Tipo controls are left as they are.
    ''' </summary>
    Private Sub Verifica_Personalizacao_NFE()
        Try
            'Se a Licença Não Estiver mais liberada....
            If X_Nfe_Licenca <> "True" Then
                btn_NFE.Enabled = False
                btn_NFe_VisualizarXML.Enabled = False
                btn_Consulta_ReciboNFE.Enabled = False
                btn_ConsultaNFE.Enabled = False
                btn_Carta_Correcao_Eletronica.Enabled = False
                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = False
            Else
                btn_NFE.Enabled = True
                btn_NFe_VisualizarXML.Enabled = True
                btn_Consulta_ReciboNFE.Enabled = True
                btn_ConsultaNFE.Enabled = True
                btn_Carta_Correcao_Eletronica.Enabled = True
                btn_DisponibilizarArquivoXMLNFeViaFTP.Enabled = True
            End If

            ' When the NFe type field is disabled, a queued TAB moves the focus on from it.
            If txt_Tipo_NFe.Enabled = False Then SendKeys.Send("{TAB}")

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the conference layout for the current note after the shared save preamble.
    ''' </summary>
    Private Sub Relatorio_Conferencia()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            frm_Chamou = Me.Name & "_Conferencia"
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' lbl_Cod.Text goes straight into the formula; the preamble has already made sure it
            ' is numeric.
            Ds_Formula_Relatorio = "{SEL_NOTAS_EMITIDAS.CD_NOTA} = " & lbl_Cod.Text

            Centra_Relatorio("rel_Notas_Emitidas_Conferencia.lay", "OUTRAS NOTAS.", "Espelho de Outras Notas Fiscais - SEM VALOR FISCAL", False, 0)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Comando 0 prints the branch's configured note layout, 1 the romaneio, 2 the contract and 3
    ''' the distrato. Any other value passes through the preamble and the name lookup, prints
    ''' nothing, and still reaches GravarMD5. Gera_Entrada_Transferencia runs before any report,
    ''' whatever the command.
    ''' </summary>
    Private Sub Relatorio(Comando As Long)
        Dim NomeRelatorio As String
        Dim BlDistrato As Boolean

        Try

            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            Gera_Entrada_Transferencia()
            'EMISSÃO RELATORIO SOBRE PRÉ-NOTA
            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            ' A status of 2 uses the plain form name in frm_Chamou, while every other status is
            ' tagged as a pre-note.
            If ed_Status.Text = 2 Then
                frm_Chamou = Me.Name
            Else
                frm_Chamou = Me.Name & "_Pre_Nota"
            End If
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            'SELECT BASEADO NA VIEW TRATADA NO BANCO DE DADOS
            Ds_Formula_Relatorio = "{SRE_NOTAS_EMITIDAS.CD_NOTA} = " & lbl_Cod.Text

            'BUSCA NOME DO RELATÓRIO CONFIGURADO NO CADASTRO DE FILIAIS
            frm_Principal.st_Status.Text = "Aguarde... Buscando Relatório Venda Filial."
            Application.DoEvents()
            ' The layout name comes from the DS_NOME_NOTA_OUTRAS column of this branch's row. The
            ' same check applies to every command, even those that print a fixed layout.
            NomeRelatorio = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_NOME_NOTA_OUTRAS", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & CLng(ed_Filial.Text), "", "", False)

            ' A blank name ends the method here, before any report and before GravarMD5.
            If Trim(NomeRelatorio) = "" Then
                MsgBox("Relatório de Nota Fiscal não Configurado!" & vbNewLine &
                       "Verifique o Nome do Relatório Configurado no [Cadastro de Filiais e/ou Cadastro de Séries].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Commands 0 and 1 print with the SRE_NOTAS_EMITIDAS formula set above, while 2 and 3
            ' replace it with a SEL_NOTAS_EMITIDAS formula.
            Select Case Comando

                Case 0, 3
                    If Comando = 0 Then
                        Centra_Relatorio(NomeRelatorio, "DADOS DA NOTA FISCAL.", "Relatório de Nota Fiscal", False, 0)
                    ElseIf Imp_Estilo <> 0 Then
                        frm_Chamou = Me.Name & "_Distrato"
                        Ds_Formula_Relatorio = "{SEL_NOTAS_EMITIDAS.CD_NOTA} = " & lbl_Cod.Text
                        BlDistrato = True
                        ' If a distrato date is already stored, Yes keeps BlDistrato true, so the
                        ' date is rewritten below. No copies the stored date into txt_DescCampo
                        ' and clears BlDistrato, so the report prints without an update.
                        If IsDate(TbNotaEmitida.Fields("DT_DISTRATO").Value) Then
                            Select Case MsgBox("DISTRATO JÁ IMPRESSO ANTERIORMENTE!" & vbNewLine _
                                    & "ATUALIZAR DATA DE IMPRESSÃO?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                                Case MsgBoxResult.Yes
                                Case MsgBoxResult.No
                                    txt_DescCampo = TbNotaEmitida.Fields("DT_DISTRATO").Value
                                    BlDistrato = False
                            End Select
                        End If
                        ' txt_DescCampo decides the outcome. "0" clears DT_DISTRATO and prints
                        ' nothing, a valid date is stored (when BlDistrato) and the distrato
                        ' printed, and anything else only shows a warning.
                        If txt_DescCampo = "0" Then
                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DT_DISTRATO = NULL WHERE CD_NOTA = " & lbl_Cod.Text)
                            MsgBox("Registro Alterado com Sucesso!", MsgBoxStyle.Information, "Mivorio Empresarial")
                        ElseIf IsDate(txt_DescCampo) = True Then
                            If BlDistrato Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Data do Distrato."
                                Application.DoEvents()
                                ' Format yields a six-digit text of a two-digit year, month and
                                ' day, which is passed to CONVERT with style 102.
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DT_DISTRATO = " &
                                                "CONVERT(DATETIME, '" & Format(CDate(txt_DescCampo), "yyMMdd") & "', 102)" &
                                                " WHERE CD_NOTA = " & lbl_Cod.Text)
                            End If
                            frm_Chamou = Me.Name & "_Distrato"
                            Centra_Relatorio("rel_Notas_Emitidas_Distrato.lay", "DADOS DA NOTA FISCAL - DISTRATO.", "Relatório de Nota Fiscal - Distrato", False, 0)
                        Else
                            MsgBox("RELATÓRIO NÃO PODE SER GERADO!" & vbNewLine _
                                    & "DATA DO DISTRATO DEVE SER INFORMADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                    End If

                ' Command 1 keeps the SRE_NOTAS_EMITIDAS formula, and command 2 switches to
                ' SEL_NOTAS_EMITIDAS before printing.
                Case 1, 2
                    If Comando = 1 Then
                        frm_Chamou = Me.Name & "_Romaneio"
                        Centra_Relatorio("rel_Notas_Emitidas_Romaneio.lay", "DADOS DA NOTA FISCAL - ROMANEIO.", "Relatório de Nota Fiscal - Romaneio", False, 0)
                    End If

                    If Comando = 2 Then
                        frm_Chamou = Me.Name & "_Contrato"
                        Ds_Formula_Relatorio = "{SEL_NOTAS_EMITIDAS.CD_NOTA} = " & lbl_Cod.Text
                        Centra_Relatorio("rel_Notas_Emitidas_Contrato.lay", "DADOS DA NOTA FISCAL - CONTRATO.", "Relatório de Nota Fiscal - Contrato", False, 0)
                    End If
            End Select

            ' Runs after every command that reached the Select, including distrato paths that
            ' printed nothing. It is keyed on CD_NOTA in TBL_NOTAS_EMITIDAS.
            GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one set of label rows per requested copy in a per-user temporary table, then prints
    ''' them filtered by note and user.
    ''' </summary>
    Private Sub Relatorio_Etiqueta()
        Dim Qt_Etiqueta As String
        Dim SQL As String

        Try
            If IsNumeric(lbl_Cod.Text) = False Then
                Gravar(0)
                If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária."
            Application.DoEvents()
            ' The user's old temporary rows are removed before the quantity prompt, so cancelling
            ' still leaves this user with no rows.
            CnBanco.Execute("DELETE FROM DBO.TMP_NOTAS_FISCAIS_ETIQUETAS WHERE CD_USUARIO = " & Codigo_Usuario)

            ' Cancelling the InputBox returns empty text, which fails IsNumeric and ends the
            ' method. Only values from 1 to 9999 go on.
            Qt_Etiqueta = InputBox("Digite a Quantidade de Etiquetas : ", "Quantidade: ", "1")
            If IsNumeric(Qt_Etiqueta) = False Then Exit Sub
            If Qt_Etiqueta <= 0 Then Exit Sub
            'IMPEDIR DO USUÁRIO PASSAR DA QUANTIDADE
            If Qt_Etiqueta > 9999 Then
                MsgBox("O Máximo de Etiquetas Permitida é [9999].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Loading_Inicia()
            Cursor.Current = Cursors.WaitCursor
            ' Each pass copies every view row for the note, so a note whose view returns 2 rows,
            ' printed as 3 labels, inserts 6 rows.
            For I = 0 To Qt_Etiqueta - 1
                frm_Principal.st_Status.Text = "Aguarde... Gerando Dados das Etiquetas."
                Application.DoEvents()

                SQL = "INSERT INTO DBO.TMP_NOTAS_FISCAIS_ETIQUETAS " &
                "(CD_LANCAMENTO, CD_USUARIO, " &
                "CD_ENTIDADE, DS_FANTASIA_ENTIDADE, NR_DDD_ENTIDADE, DS_ENTIDADE, NR_TELEFONE_ENTIDADE, " &
                "CD_ITEM, CD_MATERIAL, DS_MATERIAL, " &
                "DT_EMISSAO, NR_DOCUMENTO, DS_FILIAL, DS_LOGOMARCA_FILIAL, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, DS_LETRA_FILIAL, " &
                "NR_CEP_FILIAL, " &
                "NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, " &
                "DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_LETRA_ENTIDADE, " &
                "NR_CEP_ENTIDADE, NR_NUMERO_ENTIDADE, DS_COMPLEMENTO_ENTIDADE, NR_CPFCNPJ_ENTIDADE, NR_IE_ENTIDADE, " &
                "DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, DS_GRUPO, DS_SUBGRUPO)" &
                "SELECT " &
                "CD_NOTA, " &
                "  " & Codigo_Usuario & ", " &
                "CD_ENTIDADE, DS_FANTASIA_ENTIDADE, NR_DDD_ENTIDADE, DS_ENTIDADE, NR_TELEFONE_ENTIDADE, " &
                "CD_ITEM, CD_MATERIAL, DS_MATERIAL, " &
                "DT_EMISSAO, NR_DOCUMENTO, DS_FILIAL, DS_LOGOMARCA_FILIAL, DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, DS_LETRA_FILIAL, " &
                "NR_CEP_FILIAL, " &
                "NR_NUMERO_FILIAL, DS_COMPLEMENTO_FILIAL, NR_CPFCNPJ_FILIAL, NR_IE_FILIAL, " &
                "DS_CIDADE_FILIAL, DS_UF_FILIAL, DS_ENDERECO_ENTIDADE, DS_BAIRRO_ENTIDADE, DS_LETRA_ENTIDADE, " &
                "NR_CEP_ENTIDADE, NR_NUMERO_ENTIDADE, DS_COMPLEMENTO_ENTIDADE, NR_CPFCNPJ_ENTIDADE, NR_IE_ENTIDADE, " &
                "DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, DS_GRUPO, DS_SUBGRUPO " &
                "FROM DBO.SEL_NOTAS_EMITIDAS_ETIQUETAS WHERE CD_NOTA = " & lbl_Cod.Text

                CnBanco.Execute(SQL)
            Next

            ' The wait cursor and the loading indicator end only on the normal path; an exception
            ' inside the loop goes straight to Trata_Erros.
            Cursor.Current = Cursors.Default
            Loading_Fim()

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()
            frm_Chamou = Me.Name & "_Etiqueta"
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' CD_LANCAMENTO holds the note's CD_NOTA from the insert above, and CD_USUARIO this user's code.
            Ds_Formula_Relatorio = "{TMP_NOTAS_FISCAIS_ETIQUETAS.CD_LANCAMENTO} = " & lbl_Cod.Text & " AND {TMP_NOTAS_FISCAIS_ETIQUETAS.CD_USUARIO} = " & Codigo_Usuario

            Centra_Relatorio("rel_Etiqueta_Nota_Fiscal.lay", "ETIQUETA NOTA FISCAL.", "Etiqueta Nota Fiscal", False, 0)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region


End Class
