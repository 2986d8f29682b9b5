' Event handlers for a data-entry form cover purchase-order number entry, the freight payer
' (tomador) lookup, an additional unit value field, and buttons that open related screens, reports
' or generation routines. Most button handlers act only when lbl_Cod holds a numeric code, meaning
' the record has been saved, and some also require a status value (the ed_Status_NFE prefix, or
' ed_Status = 2) or a flag on the document type. Text fields share one pattern: GotFocus calls
' ComFocus, LostFocus calls SemFocus, KeyPress filters characters, and Validating skips its work
' when the text equals the shared txt_DescCampo. Shared values such as frm_Chamou, frm_Nome,
' Codigo_Pesquisado and Ds_Formula_Relatorio are assigned before the form or routine that follows
' is opened. Exceptions are not rethrown; they go to Trata_Erros.
Imports System.IO
Imports System.ComponentModel
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All the work is in Gerar_Mensagem_Regra; the handler only adds error routing around it.
    ''' </summary>
    Private Sub btn_Regra_OBS_Click(sender As Object, e As EventArgs) Handles btn_Regra_OBS.Click
        Try
            Call Gerar_Mensagem_Regra()
        Catch ex As Exception
            ' The reported text joins the exception message with the running method's name, so the
            ' report shows which handler failed; every Catch in this class builds it the same way.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Works only on a saved record. The electronic correction letter opens only when ed_Status_NFE
    ''' starts with "100"; text starting "101", for example, gets the warning. A non-numeric lbl_Cod
    ''' does nothing and shows no message.
    ''' </summary>
    Private Sub btn_Carta_Correcao_Eletronica_Click(sender As Object, e As EventArgs) Handles btn_Carta_Correcao_Eletronica.Click
        Try
            If IsNumeric(lbl_Cod.Text) Then
                If Mid(ed_Status_NFE.Text, 1, 3) = "100" Then
                    ' Opens the correction-letter form through Centra_Detalhamento with mode 1.
                    ' The Exit Sub returns at once after the call.
                    Call Centra_Detalhamento(frm_Outras_Notas_Carta_Correcao, 1)
                    Exit Sub
                Else

                    MsgBox("Status da Documento Atual não Permite Lançamento de Carta de Correção Eletrônica!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_NrOrdemCompra_GotFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCompra.GotFocus
        Call ComFocus(txt_NrOrdemCompra, "Número da Ordem de Compra.", 1)
    End Sub
    Private Sub txt_NrOrdemCompra_LostFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCompra.LostFocus
        Call SemFocus(txt_NrOrdemCompra, 1)
    End Sub
    Private Sub txt_NrOrdemCompra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrOrdemCompra.KeyPress
        ' The typed character is replaced by whatever Letras returns, so all filtering rules for
        ' the order number live in that function.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' Resending is allowed only when ed_Status_NFE starts with "101". After the user confirms,
    ''' leftover session PDFs are removed, frm_Chamou is tagged and frm_Email is opened.
    ''' </summary>
    Private Sub btn_NFe_ReEnviar_XML_Cancelamento_Click(sender As Object, e As EventArgs) Handles btn_NFe_ReEnviar_XML_Cancelamento.Click
        Try
            If IsNumeric(lbl_Cod.Text) Then
                If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then
                    ' vbDefaultButton2 makes No the default button, so pressing Enter does not
                    ' confirm the resend.
                    If MsgBox("Confirma Re-Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & ed_Documento.Text & "?", vbCritical + vbYesNo + vbQuestion + vbDefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        ' The four file names are keyed by Sessao_ID, and two folders are used
                        ' (RelatoriosPDF and Arquivos). Each Delete runs only after Exists, so a
                        ' missing file is skipped and raises no error. This runs before frm_Email
                        ' opens, so this session's earlier Danfe, Dacte and Boleto PDFs are gone
                        ' by then.
                        If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf")
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf")
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf")
                        End If

                        If File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf") Then
                            File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf")
                        End If

                        ' The "_Cancelamento" suffix on the form name is set before the email form
                        ' is shown, so the value is already in place when frm_Email loads.
                        frm_Chamou = Me.Name & "_Cancelamento"

                        Call Centra_Pesquisa_Sem_Maximizar(frm_Email)
                    End If
                Else
                    MsgBox("Status da NF-e Diferente de Cancelamento!" & vbNewLine & "Impossível Re-Enviar XML de Cancelanento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Has no Try block. Atualiza_Valores runs only for a saved record whose ed_Status text equals
    ''' 2 under VB's implicit conversion, and only when lbl_Operacao reads "ENTRADA". Any other
    ''' status does nothing silently; only a wrong operation shows a message.
    ''' </summary>
    Private Sub btn_Markup_Click(sender As Object, e As EventArgs) Handles btn_Markup.Click
        If IsNumeric(lbl_Cod.Text) Then
            If ed_Status.Text = 2 Then
                If lbl_Operacao.Text = "ENTRADA" Then
                    Call Atualiza_Valores()
                Else
                    MsgBox("Markup só pode ser Gerado em Lançamentos de Entrada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If
        End If
    End Sub
    Private Sub btn_ReferenciarNF_Produtor_Rural_Click(sender As Object, e As EventArgs) Handles btn_ReferenciarNF_Produtor_Rural.Click
    End Sub
    ''' <summary>
    ''' Generating a service order depends on the X_SIMPLES_REMESSA column of the row in
    ''' TBL_TIPO_DOCUMENTOS that matches txt_TipoDoc. Both the record code and the type code must be
    ''' numeric.
    ''' </summary>
    Private Sub btn_Gerar_Ordem_Servico_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Ordem_Servico.Click
        Try
            If IsNumeric(lbl_Cod.Text) Then
                If IsNumeric(txt_TipoDoc.Text) Then
                    ' The status text is set and then DoEvents runs, so the message is painted
                    ' before the blocking database lookup.
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento [Simples Remessa]."
                    Application.DoEvents()
                    ' The trimmed string from Busca_Campo_Tabela is used directly as the If
                    ' condition, so VB converts it to Boolean. "True" or a nonzero number passes;
                    ' "False" or "0" shows the warning. Text that cannot be converted raises an
                    ' exception, which the Catch handles.
                    If Trim(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_SIMPLES_REMESSA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False)) Then
                        Call Gerar_Ordem_Servico()
                    Else
                        MsgBox("Tipo de Documento não Permite Gerar Ordem de Serviço!" & vbNewLine & "Opção Disponível Apenas para Tipo de Documento com Função de [Simples Remessa].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same Simples Remessa check as btn_Gerar_Ordem_Servico_Click; only the routine
    ''' called at the end differs.
    ''' </summary>
    Private Sub btn_Gerar_Ordem_Servico_Individual_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Ordem_Servico_Individual.Click
        Try
            If IsNumeric(lbl_Cod.Text) Then
                If IsNumeric(txt_TipoDoc.Text) Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento [Simples Remessa]."
                    Application.DoEvents()

                    If Trim(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_SIMPLES_REMESSA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False)) Then
                        Call Gerar_Ordem_Servico_Individual_Servico()
                    Else
                        MsgBox("Tipo de Documento não Permite Gerar Ordem de Serviço!" & vbNewLine & "Opção Disponível Apenas para Tipo de Documento com Função de [Simples Remessa].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_tomador_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_tomador_Frete.GotFocus
        Call ComFocus(txt_tomador_Frete, "Código do Tomador do Frete.", 1)
    End Sub

    Private Sub txt_tomador_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_tomador_Frete.LostFocus
        Call SemFocus(txt_tomador_Frete, 1)
    End Sub
    Private Sub txt_tomador_Frete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_tomador_Frete.KeyPress
        ' The character code goes through Numeros and is turned back into a Char, so Numeros
        ' decides which keys reach the field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_tomador_Frete_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_tomador_Frete.KeyDown
        Try
            ' The key code held in Cd_Campo_Pesq opens the same entity search as clicking
            ' btn_tomador_Frete; the KeyEventArgs is passed on as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_tomador_Frete_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Skips the lookup when the text equals txt_DescCampo. A numeric code is searched in
    ''' TBL_ENTIDADES: if no row matches (for example "15" with no entity 15), the error provider is
    ''' set and e.Cancel keeps focus in the field. Blank or non-numeric text clears the label and
    ''' the error and lets focus leave.
    ''' </summary>
    Private Sub txt_tomador_Frete_Validating(sender As Object, e As CancelEventArgs) Handles txt_tomador_Frete.Validating
        Try
            If txt_tomador_Frete.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_tomador_Frete.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tomador do Frete."
                Application.DoEvents()
                Dim Tb1 As New ADODB.Recordset
                Dim Sql As String = ""
                With Tb1
                    ' A client-side cursor makes ADO fill RecordCount. A server-side forward-only
                    ' cursor would report -1, and the "= 0" test would then miss unknown codes.
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_tomador_Frete.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Tb1, Sql) : Sql = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' On a match, the entity description goes to lbl_tomador_Frete and any
                        ' earlier error mark is cleared.
                        lbl_tomador_Frete.Text = .Fields("DS_ENTIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "")
                    End If
                    .Close()
                    Tb1 = Nothing
                End With
            Else
                lbl_tomador_Frete.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_tomador_Frete_Click(sender As Object, e As EventArgs) Handles btn_tomador_Frete.Click
        Try
            ' frm_Nome carries the "_Tomador_Frete" suffix, set before the search form opens,
            ' while Centra_Pesquisa is given "frm_Transportador" as its second argument.
            frm_Nome = Me.Name & "_Tomador_Frete"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Gerar_NF_Transferencia_Click(sender As Object, e As EventArgs) Handles btn_Gerar_NF_Transferencia.Click
        Call Gera_Entrada_Transferencia()
    End Sub
    Private Sub lbl_Solicitacao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lbl_Solicitacao.LinkClicked
    End Sub
    ''' <summary>
    ''' A comprovante is printed only for a saved record with ed_Status = 2; any other status exits
    ''' with a message before the status bar changes.
    ''' </summary>
    Private Sub btn_Emitir_Comprovante_Adiantamento_Click(sender As Object, e As EventArgs) Handles btn_Emitir_Comprovante_Adiantamento.Click
        Try
            If IsNumeric(lbl_Cod.Text) Then
                If ed_Status.Text <> 2 Then
                    MsgBox("STATUS ATUAL DO LANÇAMENTO NÃO PERMITE IMPRESSÃO DE COMPROVANTE!", vbExclamation, My.Application.Info.Title)
                    Exit Sub
                End If
                Dim Cd_Transferencia As String = ""

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Adiantamento Vinculado"
                Application.DoEvents()

                ' Looks for a transfer in TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS whose
                ' CD_NOTA is this record and whose CD_OPERACAO is 3. A numeric result means a
                ' linked advance exists.
                Cd_Transferencia = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_TRANSFERENCIA", "TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "CD_NOTA = " & lbl_Cod.Text & " AND CD_OPERACAO = 3", "", "", False)

                If IsNumeric(Cd_Transferencia) Then

                    ' The order matters. frm_Chamou is tagged, the print-settings form is shown,
                    ' then the report formula is set and the report is opened.
                    frm_Chamou = Me.Name & "_Adiantamento_Cliente"
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                    ' This is the report selection formula. With Cd_Transferencia "57" it becomes
                    ' "{SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS.CD_TRANSFERENCIA} = 57".
                    Ds_Formula_Relatorio = "{SEL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS.CD_TRANSFERENCIA} = " & Cd_Transferencia
                    Call Centra_Relatorio("rel_Financeiro_Comprovante_Adiantamento.lay", "COMPROVANTE ADIANTAMENTO.", "Comprovante Crédito Financeiro - Adiantamento", False, 0)

                Else
                    MsgBox("NENHUM ADIANTAMENTO/CRÉDITO VINCULADO AO LANÇAMENTO ATUAL!", vbExclamation, My.Application.Info.Title)
                End If

                ' The status text is reset to "Pronto." on both the found and not-found paths.
                frm_Principal.st_Status.Text = "Pronto."

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Verificar_Estoque_Click(sender As Object, e As EventArgs) Handles btn_Verificar_Estoque.Click
        Try
            ' txt_DescCampo is cleared first because the message at the end treats it as empty
            ' only when nothing was written to it during the loop. It is the same shared value the
            ' Validating handlers compare against.
            txt_DescCampo = ""
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque."
            Application.DoEvents()
            Dim Tb1 As New ADODB.Recordset, Sql As String = ""
            With Tb1
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Item quantities are summed per CME, material, lot and warehouse. ISNULL turns a
                ' missing lot or warehouse into 0 so those rows group together. For example, two
                ' rows of one material with no lot, quantities 3 and 2, become one row with
                ' quantity 5 and lot 0.
                Sql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0) AS CD_LOTE, ISNULL(CD_ALMOXARIFADO, 0) AS CD_ALMOXARIFADO " & _
                      "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " & _
                      "WHERE CD_NOTA = " & lbl_Cod.Text & " " & _
                      "GROUP BY CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0), ISNULL(CD_ALMOXARIFADO, 0)"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Tb1, Sql) : Sql = ""
                If .RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Limpando Dados Temporários."
                    Application.DoEvents()

                    ' Only the current user's rows in TMP_VALIDACAO_ESTOQUE are deleted, and only
                    ' when the record has items. The deletion runs once, before the loop.
                    CnBanco.Execute("DELETE FROM DBO.TMP_VALIDACAO_ESTOQUE WHERE CD_USUARIO = " & Codigo_Usuario)

                    Do While Not .EOF
                        ' Each grouped row is checked against the filial in ed_Filial, with False
                        ' as the last argument.
                        Call Verifica_Estoque_Material(.Fields("CD_CME").Value, .Fields("CD_MATERIAL").Value, ed_Filial.Text, .Fields("NR_QUANTIDADE").Value, .Fields("CD_LOTE").Value, .Fields("CD_ALMOXARIFADO").Value, False)
                        .MoveNext()
                    Loop

                End If

                .Close()
                Tb1 = Nothing
            End With

            ' If the record has no items, the loop never runs and txt_DescCampo stays empty, so
            ' "Estoque sem Restrições" is still shown.
            If Trim(txt_DescCampo) = "" Then
                MsgBox("Estoque sem Restrições!", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Unchanged or blank text does nothing. Otherwise the duplicate check runs and the error mark
    ''' is cleared. e.Cancel is never set, so a repeated order number only produces a warning.
    ''' </summary>
    Private Sub txt_NrOrdemCompra_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrOrdemCompra.Validating
        If txt_NrOrdemCompra.Text <> txt_DescCampo Then
            If Trim(txt_NrOrdemCompra.Text) <> "" Then
                Call Verifica_Ordem_Compra()
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_NrOrdemCompra, "")
            End If
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Checks whether another record for the same entity already uses this purchase-order number.
    ''' It does nothing when the number is blank or txt_Entidade is not numeric.
    ''' </summary>
    Private Sub Verifica_Ordem_Compra()
        Try
            Dim OC As String = ""
            If Trim(txt_NrOrdemCompra.Text) <> "" Then
                If IsNumeric(txt_Entidade.Text) Then

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando OC Outros Lançamentos."
                    Application.DoEvents()

                    If IsNumeric(lbl_Cod.Text) Then
                        ' When the record is already saved, its own CD_NOTA is excluded so it does
                        ' not match itself. Single quotes in the number are doubled, so A'1 is
                        ' compared as 'A''1'.
                        OC = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_NOTA", "TBL_NOTAS_EMITIDAS", "(NR_ORDEM_COMPRA = '" & Replace(txt_NrOrdemCompra.Text, "'", "''") & "') AND (CD_ENTIDADE = " & txt_Entidade.Text & ") AND (CD_NOTA <> " & lbl_Cod.Text & ")", "", "", False)
                    Else
                        OC = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_NOTA", "TBL_NOTAS_EMITIDAS", "(NR_ORDEM_COMPRA = '" & Replace(txt_NrOrdemCompra.Text, "'", "''") & "') AND (CD_ENTIDADE = " & txt_Entidade.Text & ")", "", "", False)
                    End If

                    ' A numeric return is the CD_NOTA of the first matching record, and it is
                    ' shown to the user.
                    If IsNumeric(OC) Then
                        MsgBox("Ordem de Compra já Informado em Outro Lançamento!" & vbNewLine & "Código Lançamento: " & OC, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' An unsaved record is saved with Gravar(0). If lbl_Cod is still not numeric afterwards, the
    ''' handler stops. For a saved record, a save prompt appears only when TbPermissoes allows
    ''' X_ALTERAR and btn_Editar is disabled. Answering No still continues to Localizar.
    ''' </summary>
    Private Sub btn_InformacoesDeImportacao_Click(sender As Object, e As EventArgs) Handles btn_InformacoesDeImportacao.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then

                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            ' Codigo_Pesquisado must be set before Localizar, so the reload uses the current
            ' record's code.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Lancamentos_Importados_Click(sender As Object, e As EventArgs) Handles btn_Lancamentos_Importados.Click
    End Sub
    Private Sub btn_Imprimir_Romaneio_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Romaneio.Click
        ' Relatorio is chosen by its argument: 1 here, 2 for the contrato and 3 for the distrato
        ' below. The argument is the only difference between these handlers.
        Call Relatorio(1)
    End Sub
    ''' <summary>
    ''' Follows the same save-then-reload steps as btn_InformacoesDeImportacao_Click, including the
    ''' permission and btn_Editar conditions for the save prompt.
    ''' </summary>
    Private Sub btn_Complementares_Click(sender As Object, e As EventArgs) Handles btn_Complementares.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then

                Call Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If Not btn_Editar.Enabled Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        End If
                    End If
                End If
            End If

            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_UF_Consumo_Produtos_Click(sender As Object, e As EventArgs) Handles btn_UF_Consumo_Produtos.Click
    End Sub
    Private Sub btn_ImprimirContrato_Click(sender As Object, e As EventArgs) Handles btn_ImprimirContrato.Click
        If IsNumeric(lbl_Cod.Text) Then
            Call Relatorio(2)
        End If
    End Sub
    Private Sub btn_ImprimirDistrato_Click(sender As Object, e As EventArgs) Handles btn_ImprimirDistrato.Click
        If IsNumeric(lbl_Cod.Text) Then
            Call Relatorio(3)
        End If
    End Sub
    Private Sub txt_VlAdicionalUnitario_GotFocus(sender As Object, e As EventArgs) Handles txt_VlAdicionalUnitario.GotFocus
        ' This field passes 0 to ComFocus, while the other fields here pass 1; its LostFocus still
        ' passes 1.
        Call ComFocus(txt_VlAdicionalUnitario, "Valor Unitário Adicional.", 0)
    End Sub
    Private Sub txt_VlAdicionalUnitario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlAdicionalUnitario.KeyPress
        ' When Verifica_Itens returns True, e.Handled blocks the keystroke. The character is still
        ' passed through NumerosD together with the active control's current text, which is this
        ' field while it has focus.
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlAdicionalUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlAdicionalUnitario.LostFocus
        Call SemFocus(txt_VlAdicionalUnitario, 1)
    End Sub
    ''' <summary>
    ''' Formata_Campos runs only when the text differs from txt_DescCampo, so leaving the field
    ''' without a change does not reformat values.
    ''' </summary>
    Private Sub txt_VlAdicionalUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlAdicionalUnitario.Validating
        Try
            If txt_VlAdicionalUnitario.Text = txt_DescCampo Then Exit Sub
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlAdicionalUnitario_TextChanged(sender As Object, e As EventArgs) Handles txt_VlAdicionalUnitario.TextChanged
        ' Any text change, whether typed or set by code, raises X_Alterou_Valores. Nothing in this
        ' class resets it.
        X_Alterou_Valores = True
    End Sub


End Class
