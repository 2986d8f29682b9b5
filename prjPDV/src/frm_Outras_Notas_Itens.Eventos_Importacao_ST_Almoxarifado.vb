' Copies one item's import-declaration data, and its additions, onto the note's other items, and
' handles focus, keystrokes and validation for the ST percentage fields and the warehouse code
' field. The two copy handlers work through ADO recordsets on the shared connection
' ConexaoBd.CnBanco. Each takes the first record found for the note as the source, walks the rows
' of dgv_Detalhamento, and inserts a copy only where a row's item has no record yet. The numeric
' text boxes share one pattern: ComFocus on entry, a key filter on each keystroke, SemFocus on
' exit, and Formata_Campos on validation. Errors in handlers go to Trata_Erros with the handler's
' name appended.
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the note's first import-declaration record to every other grid item that has none.
    ''' The grid row whose CD_ITEM equals the source's CD_ITEM_NF is skipped. Rows that already have
    ''' a record are left untouched, so a second run inserts nothing new. Each inserted record's
    ''' CD_ITEM comes from a counter that starts at the source's CD_ITEM.
    ''' </summary>
    Private Sub btn_Dados_Importacao_DI_Copiar_Click(sender As Object, e As EventArgs) Handles btn_Dados_Importacao_DI_Copiar.Click
        ' Rst_Pesq holds the source record; Rst_Grv is reopened for each grid row to check for an
        ' existing record and to insert. Both are closed in Finally.
        Dim Rst_Pesq As New ADODB.Recordset
        Dim Rst_Grv As New ADODB.Recordset
        Try

            Dim SQL As String = ""
            Dim CD_Item As Int32 = 0

            If dgv_Detalhamento.RowCount <= 0 Then
                MsgBox("Nenhum Produto Lançado no Detalhamento de Itens!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Copies only go to rows other than the source, so a one-row grid is refused before
            ' any query runs.
            If dgv_Detalhamento.RowCount = 1 Then
                MsgBox("Para Importação da Declaração de Importação é Necessário ter Mais de 1 Produto!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Answering No returns before any recordset is opened or any row is written.
            If MsgBox("Confirma Importar Declaração de Importação para Todos os Itens?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            With Rst_Pesq
                ' A client-side cursor makes RecordCount report the real number of rows, which
                ' both RecordCount checks below depend on.
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rst_Grv
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With


            With Rst_Pesq

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Documento de Importação."
                ' DoEvents lets the status bar repaint before the blocking query runs.
                Application.DoEvents()

                ' Val turns non-numeric note text into 0, so the query always receives a number.
                SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO " & _
                      "WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ")"
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                SQL = String.Empty

                If .RecordCount > 0 Then

                    ' Only the current (first) record is ever read; the cursor is never moved.
                    ' Every copy takes its fields from this one record even when the note has
                    ' several.
                    CD_Item = .Fields("CD_ITEM").Value

                    For Contador As Int32 = 0 To dgv_Detalhamento.RowCount - 1
                        ' Compares the source's note item with this grid row's item; only rows
                        ' that differ become copy targets and advance the counter.
                        If Rst_Pesq.Fields("CD_ITEM_NF").Value <> dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value Then
                            With Rst_Grv

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Documento de Importação."
                                Application.DoEvents()

                                ' Closes the previous row's query before reopening, because an ADO
                                ' recordset cannot be opened while already open.
                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO " & _
                                      "WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ") " & _
                                      "AND (CD_ITEM_NF = " & dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value & ")"
                                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                                SQL = String.Empty

                                ' An existing record for this item means nothing is written, so
                                ' data already entered for it is kept.
                                If .RecordCount <= 0 Then

                                    .AddNew()
                                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                                    ' CD_NOTA is stored from the raw text, while the queries use
                                    ' Val of the same text.
                                    .Fields("CD_NOTA").Value = ed_Nota.Text
                                    .Fields("CD_ITEM_NF").Value = dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value
                                    .Fields("CD_ITEM").Value = CD_Item

                                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                                    ' Null source columns are not assigned, leaving those columns
                                    ' of the new record at whatever the insert gives them.
                                    If Not IsDBNull(Rst_Pesq.Fields("NR_DOCUMENTO_DI").Value) Then .Fields("NR_DOCUMENTO_DI").Value = Rst_Pesq.Fields("NR_DOCUMENTO_DI").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("DT_REGISTRO_DI").Value) Then .Fields("DT_REGISTRO_DI").Value = Rst_Pesq.Fields("DT_REGISTRO_DI").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("DS_LOCAL_DESEMBARACO").Value) Then .Fields("DS_LOCAL_DESEMBARACO").Value = Rst_Pesq.Fields("DS_LOCAL_DESEMBARACO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("DS_UF_DESEMBARACO").Value) Then .Fields("DS_UF_DESEMBARACO").Value = Rst_Pesq.Fields("DS_UF_DESEMBARACO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("DT_DESEMBARACO").Value) Then .Fields("DT_DESEMBARACO").Value = Rst_Pesq.Fields("DT_DESEMBARACO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("CD_EXPORTADOR").Value) Then .Fields("CD_EXPORTADOR").Value = Rst_Pesq.Fields("CD_EXPORTADOR").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("NR_VIA_TRANSPORTE_INTERNACIONAL").Value) Then .Fields("NR_VIA_TRANSPORTE_INTERNACIONAL").Value = Rst_Pesq.Fields("NR_VIA_TRANSPORTE_INTERNACIONAL").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_ADICIONAL_FRETE_RENOVACAO_MARINHA").Value) Then .Fields("VL_ADICIONAL_FRETE_RENOVACAO_MARINHA").Value = Rst_Pesq.Fields("VL_ADICIONAL_FRETE_RENOVACAO_MARINHA").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("NR_FORMA_IMPORTACAO").Value) Then .Fields("NR_FORMA_IMPORTACAO").Value = Rst_Pesq.Fields("NR_FORMA_IMPORTACAO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("CD_ADQUIRENTE_ENCOMENDANTE").Value) Then .Fields("CD_ADQUIRENTE_ENCOMENDANTE").Value = Rst_Pesq.Fields("CD_ADQUIRENTE_ENCOMENDANTE").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("NR_DRAW").Value) Then .Fields("NR_DRAW").Value = Rst_Pesq.Fields("NR_DRAW").Value

                                    ' The update timestamp is taken from Busca_DataHora_Servidor
                                    ' rather than the local clock.
                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                                    ' Each insert is committed at once, so rows already inserted
                                    ' stay saved if a later row fails.
                                    .Update()

                                End If

                                ' The counter advances even when no insert happened. Example:
                                ' source CD_ITEM 1, grid items 7 (source), 8 (already has a
                                ' record) and 9. Item 7 is skipped, item 8 only moves the counter
                                ' to 2, and item 9 is inserted with CD_ITEM 2.
                                CD_Item += 1

                            End With
                        End If
                    Next

                    ' Shown whenever a source record exists, even if every target already had a
                    ' record and nothing was inserted.
                    MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

                Else
                    MsgBox("Nenhuma Declaração de Importação Localizada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

            End With

            ' Reached only without an exception; after an error the status bar keeps its last
            ' "Aguarde..." text.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The handler's name is appended so the error report shows which event failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            If Rst_Pesq.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Pesq.Close()
            If Rst_Grv.State = ADODB.ObjectStateEnum.adStateOpen Then
                ' A failure between AddNew and Update leaves Rst_Grv in edit mode; CancelUpdate
                ' discards the half-filled row so Close does not fail on a pending edit.
                If Rst_Grv.EditMode <> ADODB.EditModeEnum.adEditNone Then Rst_Grv.CancelUpdate()
                Rst_Grv.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the declaration copy, but over the additions table and its own set of columns.
    ''' The same skipping, counter and existing-record rules apply.
    ''' </summary>
    Private Sub btn_Dados_Importacao_Adicao_Copiar_Click(sender As Object, e As EventArgs) Handles btn_Dados_Importacao_Adicao_Copiar.Click
        Dim Rst_Pesq As New ADODB.Recordset
        Dim Rst_Grv As New ADODB.Recordset
        Try

            Dim SQL As String = ""
            ' This initial 1 is never used: it is replaced by the source's CD_ITEM before the loop
            ' starts.
            Dim CD_Item As Int32 = 1

            If dgv_Detalhamento.RowCount <= 0 Then
                MsgBox("Nenhum Produto Lançado no Detalhamento de Itens!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If dgv_Detalhamento.RowCount = 1 Then
                MsgBox("Para Importação das Adições é Necessário ter Mais de 1 Produto!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Importar Adições para Todos os Itens?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            With Rst_Pesq
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rst_Grv
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With


            With Rst_Pesq

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Documento de Importação."
                Application.DoEvents()

                ' Looks up the additions recorded for the note; the note number goes through Val
                ' as in the declaration copy.
                SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES " & _
                      "WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ")"
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                SQL = String.Empty

                If .RecordCount > 0 Then

                    ' The counter is seeded from the first addition record only; later records of
                    ' the note are not read.
                    CD_Item = .Fields("CD_ITEM").Value

                    For Contador As Int32 = 0 To dgv_Detalhamento.RowCount - 1
                        ' The grid row matching the source's CD_ITEM_NF is the origin of the data
                        ' and gets no copy.
                        If Rst_Pesq.Fields("CD_ITEM_NF").Value <> dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value Then
                            With Rst_Grv

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Documento de Importação."
                                Application.DoEvents()

                                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                                SQL = "SELECT * FROM DBO.TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES " & _
                                      "WHERE (CD_NOTA = " & Val(ed_Nota.Text) & ") " & _
                                      "AND (CD_ITEM_NF = " & dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value & ")"
                                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                                SQL = String.Empty

                                ' Inserts only when this item has no addition record yet;
                                ' otherwise the existing record is left alone and only the counter
                                ' moves on.
                                If .RecordCount <= 0 Then

                                    .AddNew()
                                    .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                                    .Fields("CD_NOTA").Value = ed_Nota.Text
                                    .Fields("CD_ITEM_NF").Value = dgv_Detalhamento.Rows(Contador).Cells("CD_ITEM").Value
                                    .Fields("CD_ITEM").Value = CD_Item

                                    .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario

                                    ' Each column is copied only when the source value is not
                                    ' Null.
                                    If Not IsDBNull(Rst_Pesq.Fields("NR_ADICAO").Value) Then .Fields("NR_ADICAO").Value = Rst_Pesq.Fields("NR_ADICAO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("NR_ADICAO_SEQUENCIAL").Value) Then .Fields("NR_ADICAO_SEQUENCIAL").Value = Rst_Pesq.Fields("NR_ADICAO_SEQUENCIAL").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_DESCONTO_ADICAO").Value) Then .Fields("VL_DESCONTO_ADICAO").Value = Rst_Pesq.Fields("VL_DESCONTO_ADICAO").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_PIS").Value) Then .Fields("VL_PIS").Value = Rst_Pesq.Fields("VL_PIS").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_COFINS").Value) Then .Fields("VL_COFINS").Value = Rst_Pesq.Fields("VL_COFINS").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_BASE_PIS").Value) Then .Fields("VL_BASE_PIS").Value = Rst_Pesq.Fields("VL_BASE_PIS").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_BASE_COFINS").Value) Then .Fields("VL_BASE_COFINS").Value = Rst_Pesq.Fields("VL_BASE_COFINS").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("VL_OUTRAS").Value) Then .Fields("VL_OUTRAS").Value = Rst_Pesq.Fields("VL_OUTRAS").Value

                                    If Not IsDBNull(Rst_Pesq.Fields("CD_FABRICANTE").Value) Then .Fields("CD_FABRICANTE").Value = Rst_Pesq.Fields("CD_FABRICANTE").Value

                                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                                    ' Commits this row's addition immediately; earlier inserts
                                    ' survive if a later row throws.
                                    .Update()

                                End If

                                ' Increments for every non-source row, inserted or not, so
                                ' numbering follows grid position after the source.
                                CD_Item += 1

                            End With
                        End If
                    Next

                    MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

                Else
                    ' No addition record for the note means nothing is written and the grid is
                    ' untouched.
                    MsgBox("Nenhuma Adição de Importação Localizada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

            End With

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            ' Cleanup runs on success, on error and on the early exits after the recordsets are
            ' created; recordsets that were never opened are skipped by the State checks.
            If Rst_Pesq.State = ADODB.ObjectStateEnum.adStateOpen Then Rst_Pesq.Close()
            If Rst_Grv.State = ADODB.ObjectStateEnum.adStateOpen Then
                If Rst_Grv.EditMode <> ADODB.EditModeEnum.adEditNone Then Rst_Grv.CancelUpdate()
                Rst_Grv.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Passes the control, a description text and 0 to ComFocus when the field gains focus.
    ''' </summary>
    Private Sub txt_PrMargem_ST_GotFocus(sender As Object, e As System.EventArgs) Handles txt_PrMargem_ST.GotFocus
        Call ComFocus(Me.txt_PrMargem_ST, "Percentual Margem Situação Tributária.", 0)
    End Sub

    Private Sub txt_PrMargem_ST_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrMargem_ST.KeyPress
        ' Replaces the typed character with whatever NumerosD returns for its key code and the
        ' box's current text. The text is read from ActiveControl, which is this box while it has
        ' focus.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrMargem_ST_LostFocus(sender As Object, e As System.EventArgs) Handles txt_PrMargem_ST.LostFocus
        Call SemFocus(Me.txt_PrMargem_ST, 1)
    End Sub

    Private Sub txt_PrMargem_ST_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrMargem_ST.Validating
        Try
            ' When the text equals Variaveis.txt_DescCampo, validation returns without calling
            ' Formata_Campos.
            If txt_PrMargem_ST.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Runs on every validation of this field; failures go to Trata_Erros and do not cancel
            ' the focus change.
            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same focus, key-filter and validation pattern as the margin field above, applied to the ST
    ''' ICMS rate.
    ''' </summary>
    Private Sub txt_AliquotaICMS_ST_GotFocus(sender As Object, e As System.EventArgs) Handles txt_AliquotaICMS_ST.GotFocus
        Call ComFocus(Me.txt_AliquotaICMS_ST, "Aliquota de ICMS ST.", 0)
    End Sub

    Private Sub txt_AliquotaICMS_ST_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_AliquotaICMS_ST.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_AliquotaICMS_ST_LostFocus(sender As Object, e As System.EventArgs) Handles txt_AliquotaICMS_ST.LostFocus
        Call SemFocus(Me.txt_AliquotaICMS_ST, 1)
    End Sub

    Private Sub txt_AliquotaICMS_ST_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_AliquotaICMS_ST.Validating
        Try
            ' Same guard as the other ST fields: the txt_DescCampo text skips formatting.
            If txt_AliquotaICMS_ST.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_NumerosDeSerie_Click(sender As Object, e As EventArgs) Handles btn_NumerosDeSerie.Click
    End Sub

    ''' <summary>
    ''' Same numeric-field pattern, applied to the ST base reduction percentage.
    ''' </summary>
    Private Sub txt_PrReducaoST_GotFocus(sender As Object, e As System.EventArgs) Handles txt_PrReducaoST.GotFocus
        Call ComFocus(Me.txt_PrReducaoST, "Percentual de Redução da Base de Calculo do ICMS ST.", 0)
    End Sub

    Private Sub txt_PrReducaoST_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrReducaoST.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrReducaoST_LostFocus(sender As Object, e As System.EventArgs) Handles txt_PrReducaoST.LostFocus
        Call SemFocus(Me.txt_PrReducaoST, 1)
    End Sub

    Private Sub txt_PrReducaoST_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrReducaoST.Validating
        Try
            ' Formatting is skipped when the box holds the txt_DescCampo text.
            If txt_PrReducaoST.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Detalhamento_Informacao_Adicional_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Informacao_Adicional.Click
    End Sub

    ''' <summary>
    ''' Entry into the warehouse code field uses the same ComFocus call as the numeric ST fields.
    ''' </summary>
    Private Sub txt_Almoxarifado_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Almoxarifado.GotFocus
        Call ComFocus(Me.txt_Almoxarifado, "Código do Almoxarifado.", 0)
    End Sub

    Private Sub txt_Almoxarifado_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Almoxarifado.KeyDown
        Try
            ' A key matching Variaveis.Cd_Campo_Pesq runs the warehouse button's click handler
            ' directly, passing the KeyEventArgs as its EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Almoxarifado_Click(sender, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Almoxarifado_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Almoxarifado.KeyPress
        ' Uses Numeros with the key code only, unlike the ST fields, whose NumerosD call also
        ' receives the box's current text.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Almoxarifado_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Almoxarifado.LostFocus
        ' Leaving the field calls SemFocus with the same arguments as the other fields in this
        ' form.
        Call SemFocus(Me.txt_Almoxarifado, 1)
    End Sub

End Class
