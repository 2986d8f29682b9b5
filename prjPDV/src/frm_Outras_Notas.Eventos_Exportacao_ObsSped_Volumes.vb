' Handles button, menu and field events of the other-notes form: reversing goods arrival, writing
' an ICMS text into the observation box, validating the SPED observation code, filtering keys in
' the volume and loading-order fields, and opening NF-e lookups. The reversal validates the loaded
' note, then runs between Transacao_Iniciar and Transacao_Finalizar. Inside, it flags the note,
' recomputes final cost per item, then recomputes stock per item, and finally reloads the note
' through Codigo_Pesquisado and Localizar. Lookup handlers set the shared frm_Nome just before
' calling Centra_Pesquisa. Recordsets are client-side ADODB on CnBanco, opened via
' Abrir_RecordSet, and exceptions go to Trata_Erros.
Imports ADODB
Imports System.ComponentModel
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form


#Region "  BOTÕES  "


    ''' <summary>
    ''' Reverses the arrival of an entry note's goods. Checks run in order and exit silently or with
    ''' a message before any transaction is opened, so a rejected request changes nothing in the
    ''' database.
    ''' </summary>
    Private Sub btn_Estornar_Chegada_Mercadoria_Click(sender As Object, e As EventArgs) Handles btn_Estornar_Chegada_Mercadoria.Click

        Try

            ' The note code and document type are concatenated into the SQL below, so a
            ' non-numeric value in either stops here.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            If Not IsNumeric(txt_TipoDoc.Text) Then Exit Sub

            ' The first three characters of the NF-e status are compared as text. 101 is rejected
            ' as cancelled, and 301 or 302 further down as denied, per their messages.
            If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then
                MsgBox("Não é Possível Alterar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            'SE NF-E ESTÁ DENEGADA
            If Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then
                MsgBox("Não é Possível Alterar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If btn_Editar.Enabled = False Then Exit Sub

            ' Only a record whose status text equals 2 may be reversed. Any other value, including
            ' empty, gets the warning.
            If ed_Status.Text <> 2 Then
                MsgBox("Atenção... Status do Lançamento não Permite Realizar esse Operação.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            ' DoEvents lets the status bar repaint before the blocking database call that follows.
            ' The same pairing recurs below.
            Application.DoEvents()

            ' Looks up CD_OPERACAO for the note's document type. Anything other than 1, including
            ' a missing type, is refused as not being an entry operation.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_OPERACAO", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False) <> 1 Then
                MsgBox("Este Procedimento só pode ser Realizado com Operações de Entrada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Estornar Chegada da Mercadoria?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            ' From here on, database writes sit inside the transaction. A failed start aborts
            ' before anything is written.
            If Not Transacao_Iniciar(Me) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados de Estoque do Lançamento."
            Application.DoEvents()

            ' Flags the note with X_ESTOQUE_FUTURO = 1 before costs and stock are recomputed,
            ' inside the same transaction.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET X_ESTOQUE_FUTURO = 1 WHERE CD_NOTA = " & lbl_Cod.Text)

            Dim TbItensNF = New ADODB.Recordset
            Dim SQL As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens NF - Custo Final."
            Application.DoEvents()

            With TbItensNF
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Only items with CD_OPERACAO = 1 are read for the cost step.
                SQL = "SELECT CD_ID, CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, VL_UNITARIO, VL_UNITARIO_CONVERTIDO, DS_REGRA_CUSTO_FINAL FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_OPERACAO = 1 AND CD_NOTA = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbItensNF, SQL)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF

                        ' Items without a final-cost rule are skipped. Otherwise
                        ' Atualiza_Custo_Final receives the rule, note, material, item id and
                        ' converted unit price, with 2 as the last argument.
                        If Not IsDBNull(TbItensNF.Fields("DS_REGRA_CUSTO_FINAL").Value) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Final"
                            Application.DoEvents()
                            Atualiza_Custo_Final(TbItensNF.Fields("DS_REGRA_CUSTO_FINAL").Value, lbl_Cod.Text, TbItensNF.Fields("CD_MATERIAL").Value, TbItensNF.Fields("CD_ID").Value, TbItensNF.Fields("VL_UNITARIO_CONVERTIDO").Value, 2)
                        End If

                        .MoveNext()
                    End While
                End If

                .Close()

            End With

            Dim tb = New ADODB.Recordset

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque."
            Application.DoEvents()

            With tb
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' One row per note item, joined to the note header and document type. DT_SAIDA
                ' falls back to DT_EMISSAO when the exit date is null, so the stock procedure
                ' always gets a date.
                SQL = "SELECT  dbo.TBL_NOTAS_EMITIDAS.CD_NOTA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ID, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ALMOXARIFADO, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_LOTE, ISNULL(dbo.TBL_NOTAS_EMITIDAS.DT_SAIDA, dbo.TBL_NOTAS_EMITIDAS.DT_EMISSAO) AS DT_SAIDA, dbo.TBL_NOTAS_EMITIDAS.CD_FILIAL, dbo.TBL_NOTAS_EMITIDAS.CD_EMPRESA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_MATERIAL, dbo.TBL_TIPO_DOCUMENTOS.CD_OPERACAO FROM    dbo.TBL_NOTAS_EMITIDAS INNER JOIN dbo.TBL_NOTAS_EMITIDAS_ITENS ON dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA INNER JOIN dbo.TBL_TIPO_DOCUMENTOS ON dbo.TBL_NOTAS_EMITIDAS.CD_TIPODOCUMENTO = dbo.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO WHERE(dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = " & lbl_Cod.Text & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, tb, SQL)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    While Not .EOF

                        ' Only rows whose operation is 1 call PROCEDURE_CALCULA_ESTOQUE and clear
                        ' kardex rows. The date is sent as six digits in yyMMdd form (two each for
                        ' year, month and day).
                        If .Fields("CD_OPERACAO").Value = 1 Then
                            CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & .Fields("CD_EMPRESA").Value & ", 2," & .Fields("CD_NOTA").Value & ", " & .Fields("CD_ID").Value & ", '" & Format(.Fields("DT_SAIDA").Value, "yyMMdd") & "', " & .Fields("CD_FILIAL").Value & ", " & .Fields("CD_MATERIAL").Value)
                            ' These four DELETEs filter on origin 2 and the whole note code, not
                            ' the item. Every kardex row of the note is cleared on the first
                            ' qualifying item, and repeats match nothing further.
                            CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE         WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                            CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO           WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                            CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES   WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                            CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO   WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        End If

                        ' Lot and warehouse recalculation run for every item regardless of
                        ' operation, but only when the column holds a numeric value. A DBNull lot
                        ' or warehouse is skipped.
                        If IsNumeric(.Fields("CD_LOTE").Value) Then CnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & .Fields("CD_LOTE").Value & ", " & .Fields("CD_MATERIAL").Value)
                        If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then CnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & .Fields("CD_ALMOXARIFADO").Value & ", " & .Fields("CD_MATERIAL").Value)

                        .MoveNext()
                    End While
                End If

                .Close()

            End With

            ' Commits. If finishing fails, the handler exits without the success message or the
            ' reload.
            If Not Transacao_Finalizar(Me) Then Exit Sub

            MsgBox("ESTORNO DOS PRODUTOS REALIZADO COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)
            ' Reloads the same note so the form reflects the new stock state.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Try
                ' Rolls back the open transaction. Any failure of the rollback itself is swallowed
                ' so that Trata_Erros below still reports the original error.
                Transacao_Cancelar(Me)
            Catch

            End Try

            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' Ensures the note is saved before showing it again. An unsaved note (non-numeric code) is
    ''' saved first; if still uncoded afterwards, the save did not produce a record and nothing more
    ''' happens.
    ''' </summary>
    Private Sub btn_InformacoesDeExportacao_Click(sender As Object, e As EventArgs) Handles btn_InformacoesDeExportacao.Click

        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            Else
                ' For an existing note, the user is offered a save only when X_ALTERAR permission
                ' is granted and btn_Editar is disabled.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If

                End If
            End If

            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the observation box with ICMS base and tax text built from pauta values of the first
    ''' item row of the note. Later rows of the result are not read.
    ''' </summary>
    Private Sub btn_Mensagem_ICMS_TRR_Click(sender As Object, e As EventArgs) Handles btn_Mensagem_ICMS_TRR.Click

        Try

            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            If Not IsNumeric(ed_Filial.Text) Then Exit Sub
            If Not IsNumeric(txt_Entidade.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando UF."
            Application.DoEvents()

            Dim tb = New ADODB.Recordset
            Dim SQL As String = ""

            With tb
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Each base is quantity times a unit pauta price, once for the branch and once for
                ' the entity.
                SQL = "SELECT (NR_QUANTIDADE * VL_UNITARIO_PAUTA_FILIAL) AS VL_BASE_ORIGEM, (NR_QUANTIDADE * VL_UNITARIO_PAUTA_ENTIDADE) AS VL_BASE_DESTINO " & _
                      "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, tb, SQL)
                SQL = String.Empty

                If .RecordCount > 0 Then
                    txt_OBS.Clear()
                    ' The tax is fixed at 12 percent of each base. Example: base 1000 gives ICMS
                    ' 120, shown as 120.00 with the "Standard" two-decimal format. When
                    ' Verifica_UF_Filial_Entidade returns False both origin and destination lines
                    ' are written, otherwise only the origin line.
                    If Not Verifica_UF_Filial_Entidade(ed_Filial.Text, txt_Entidade.Text) Then
                        txt_OBS.Text = "BASE DE CALCULO ORIGEM R$ " & Format(CDbl(tb.Fields("VL_BASE_ORIGEM").Value), "Standard") & " - ICMS " & Format(CDbl(tb.Fields("VL_BASE_ORIGEM").Value * 12 / 100), "Standard") & _
                                       vbCrLf + "BASE DE CALCULO DESTINO R$ " & Format(CDbl(tb.Fields("VL_BASE_DESTINO").Value), "Standard") & " - ICMS " & Format(CDbl(tb.Fields("VL_BASE_DESTINO").Value * 12 / 100), "Standard")
                    Else
                        txt_OBS.Text = "BASE DE CALCULO ORIGEM R$ " & Format(CDbl(tb.Fields("VL_BASE_ORIGEM").Value), "Standard") & " - ICMS " & Format(CDbl(tb.Fields("VL_BASE_ORIGEM").Value * 12 / 100), "Standard")
                    End If
                End If

                .Close()

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_ImportarNFe_Click(sender As Object, e As EventArgs) Handles btn_ImportarNFe.Click

    End Sub


#End Region

#Region "  OBSERVAÇÃO DO SPED  "


    Private Sub txt_ObsSped_GotFocus(sender As Object, e As EventArgs) Handles txt_OBSSped.GotFocus
        ComFocus(txt_OBSSped, "Observação Padrão.", 1)
    End Sub

    Private Sub txt_ObsSped_LostFocus(sender As Object, e As EventArgs) Handles txt_OBSSped.LostFocus
        SemFocus(txt_OBSSped, 1)
    End Sub


    Private Sub txt_ObsSped_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_OBSSped.KeyPress
        ' Each typed character is replaced by what Numeros returns for its code, so this field
        ' accepts only what that helper lets through.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_ObsSped_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBSSped.KeyDown

        Try
            ' The key held in Cd_Campo_Pesq opens the same message lookup as the button.
            If Cd_Campo_Pesq = e.KeyCode Then btn_ObsSped_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_ObsSped_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_OBSSped.Validating

        Try

            ' Text equal to txt_DescCampo is not validated.
            If txt_OBSSped.Text = txt_DescCampo Then Exit Sub

            ' A numeric code must exist in TBL_MENSAGENS. If missing, the error provider is set
            ' and e.Cancel keeps focus on the field. If found, its message fills lbl_OBSSped and
            ' the error is cleared. A non-numeric or empty entry clears both label and error.
            If IsNumeric(txt_OBSSped.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Observação SPED."
                Application.DoEvents()

                Dim tb = New ADODB.Recordset
                Dim SQL As String = ""

                With tb
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    SQL = "SELECT DS_MENSAGEM FROM DBO.TBL_MENSAGENS WHERE CD_MENSAGEM = " & txt_OBSSped.Text
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, tb, SQL)
                    SQL = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_OBSSped, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_OBSSped.Text = tb.Fields("DS_MENSAGEM").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_OBSSped, "")
                    End If

                    .Close()

                End With

            Else

                lbl_OBSSped.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_OBSSped, "")

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_ObsSped_Click(sender As Object, e As EventArgs) Handles btn_OBSSped.Click

        Try
            ' frm_Nome must be set before Centra_Pesquisa. Its suffix separates this caller from
            ' the other frm_Nome values this form assigns, such as "_Disponibilidade" and
            ' "_WebService".
            frm_Nome = Me.Name & "_Mensagem_SPED"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Mensagem")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "  NÚMERAÇÃO DOS VOLUMES  "

    Private Sub txt_NrVolumes_GotFocus(sender As Object, e As EventArgs) Handles txt_NrVolumes.GotFocus
        ComFocus(txt_NrVolumes, "Númeração dos Volumes.", 1)
    End Sub

    Private Sub txt_NrVolumes_LostFocus(sender As Object, e As EventArgs) Handles txt_NrVolumes.LostFocus
        SemFocus(txt_NrVolumes, 1)
    End Sub

    Private Sub txt_NrVolumes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrVolumes.KeyPress
        ' Key filtering defers to Letras. The loading-order field below uses the same helper.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
#End Region

#Region "  NÚMERAÇÃO DA ORDEM DE CARREGAMENTO  "

    Private Sub txt_NrOrdemCarregamento_GotFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCarregamento.GotFocus
        ComFocus(txt_NrOrdemCarregamento, "Númeração da Ordem de Carregamento.", 1)
    End Sub

    Private Sub txt_NrOrdemCarregamento_LostFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCarregamento.LostFocus
        SemFocus(txt_NrOrdemCarregamento, 1)
    End Sub

    Private Sub txt_NrOrdemCarregamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrOrdemCarregamento.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

#End Region

#Region "  MENU NOTA FISCAL  "

    ''' <summary>
    ''' Opens the NF-e reference search only for a saved note, with frm_Nome set to the bare form
    ''' name.
    ''' </summary>
    Private Sub btn_Detalhamento_Referenciar_NFe_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Referenciar_NFe.Click

        Try
            'SE NÃO É NUMÉRICO NÃO PERMITE CONTINUAR
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqNFe, "")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_NFeConsultaDisponiblidadeDosServicosOnLine_Click(sender As Object, e As EventArgs) Handles btn_NFeConsultaDisponiblidadeDosServicosOnLine.Click

        Try
            ' This handler and the next open the same form, frm_Nfe_Consulta. Only the frm_Nome
            ' suffix differs between them.
            frm_Nome = Me.Name & "_Disponibilidade"
            Centra_Pesquisa(frm_Nfe_Consulta, "")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_NFeConsultaRelacaoDosWebServicesOnLine_Click(sender As Object, e As EventArgs) Handles btn_NFeConsultaRelacaoDosWebServicesOnLine.Click
        Try

            frm_Nome = Me.Name & "_WebService"
            Centra_Pesquisa(frm_Nfe_Consulta, "")

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

End Class
