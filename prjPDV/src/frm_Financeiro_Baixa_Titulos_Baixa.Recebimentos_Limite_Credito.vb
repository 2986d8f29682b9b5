' Maintains the receipt entries (baixas) of a receivable title and the credit-limit ledger, and
' handles this form's close, keyboard and first-show events. Atualiza_Numero_Baixa_CR renumbers a
' lançamento's receipt items and carries each new number into the matching accounting entries.
' Carrega_Recebimentos fills the detail grid with the receipts of one installment and shows its
' balance. Gera_Limite_Credito writes a credit-limit movement for the entity. Every method that
' reads the installment takes it from the current row of
' frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber, so that grid must have a row selected before
' these methods run.
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.DateTime
Imports System.Globalization.CultureInfo
Imports Pririro
Imports MRG.Controls.UI

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numbers the receipts of the lançamento in ed_Lancamento 1, 2, 3… in recordset order, and
    ''' sets the same number on the accounting entries that point at each receipt. Item is not reset
    ''' per installment, so numbering runs across all installments of the lançamento. Example: rows
    ''' with CD_ITEM 2, 5 and 7 become -1, -2 and -3 in the loop, then 1, 2 and 3 after the sign
    ''' pass.
    ''' </summary>
    Private Sub Atualiza_Numero_Baixa_CR()
        Try
            'Variaveis Locais
            Dim TbAux As New ADODB.Recordset
            Dim Item As Integer
            Dim ComandoSql As String
            '
            With TbAux
                ' A client-side cursor gives a real RecordCount; a server-side forward-only cursor
                ' can report -1, which would skip the renumbering.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' CLng throws on an empty or non-numeric ed_Lancamento, which goes straight to the
                ' Catch without touching any row.
                ComandoSql = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ")"
                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbAux, ComandoSql)
                '
                ComandoSql = String.Empty
                ' With no receipts nothing is renumbered and the recordset is only closed.
                If .RecordCount > 0 Then
                    Item = 1
                    .MoveFirst()
                    Do Until .EOF
                        ' The WHERE uses the CD_ITEM read when the recordset was opened, so each
                        ' row is matched by its old number while being given the new one, negated
                        ' until every row has moved, so no new number meets an old one.
                        Call CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " & _
                                             "SET CD_ITEM = " & -Item & " " & _
                                             "WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (NR_PARCELA = " & .Fields("NR_PARCELA").Value & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        '
                        If IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value) Then
                            ' An empty CD_NOTA_FATURAMENTO on the parent row selects origin 6,
                            ' whose accounting entries are keyed by this lançamento. Otherwise
                            ' origin 9 is used, keyed by the billing note number instead. Both are
                            ' narrowed by the parent row's branch (CD_FILIAL) and company
                            ' (CD_EMPRESA).
                            Call CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_LANCAMENTOS_CTB " & _
                                                 "SET CD_ITEM_PARCELA = " & -Item & " " & _
                                                 "WHERE (CD_ORIGEM = 6) AND (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (NR_PARCELA = " & .Fields("NR_PARCELA").Value & ") AND (CD_ITEM_PARCELA = " & .Fields("CD_ITEM").Value & ") AND (CD_FILIAL = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_FILIAL").Value & ") AND (CD_EMPRESA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_EMPRESA").Value & ")")
                        Else
                            ' Same renumbering for entries created from a billing note:
                            ' CD_LANCAMENTO in the accounting table holds the note number here,
                            ' not the receivable lançamento.
                            Call CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_LANCAMENTOS_CTB " & _
                                                 "SET CD_ITEM_PARCELA = " & -Item & " " & _
                                                 "WHERE (CD_ORIGEM = 9) AND (CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value & ") AND (NR_PARCELA = " & .Fields("NR_PARCELA").Value & ") AND (CD_ITEM_PARCELA = " & .Fields("CD_ITEM").Value & ") AND (CD_FILIAL = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_FILIAL").Value & ") AND (CD_EMPRESA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_EMPRESA").Value & ")")
                        End If
                        '
                        Item = Item + 1
                        '
                        .MoveNext()
                    Loop
                    '
                    ' Restores the sign of the new numbers once every row has moved.
                    Call CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " & _
                                         "SET CD_ITEM = -CD_ITEM " & _
                                         "WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM < 0)")
                    ' The sign pass must use the same origin and key as the loop above, or the
                    ' accounting entries would keep negative item numbers.
                    If IsDBNull(frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value) Then
                        Call CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_LANCAMENTOS_CTB " & _
                                             "SET CD_ITEM_PARCELA = -CD_ITEM_PARCELA " & _
                                             "WHERE (CD_ORIGEM = 6) AND (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND (CD_ITEM_PARCELA < 0) AND (CD_FILIAL = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_FILIAL").Value & ") AND (CD_EMPRESA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_EMPRESA").Value & ")")
                    Else
                        Call CnBanco.Execute("UPDATE DBO.TBL_CONTABIL_LANCAMENTOS_CTB " & _
                                             "SET CD_ITEM_PARCELA = -CD_ITEM_PARCELA " & _
                                             "WHERE (CD_ORIGEM = 9) AND (CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_NOTA_FATURAMENTO").Value & ") AND (CD_ITEM_PARCELA < 0) AND (CD_FILIAL = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_FILIAL").Value & ") AND (CD_EMPRESA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_EMPRESA").Value & ")")
                    End If
                End If
                ' The recordset is closed only on the normal path. If an exception is raised, the
                ' Catch is reached with it still open.
                .Close()
            End With
            '
            TbAux = Nothing
            '
        Catch ex As Exception
            ' Errors are reported through Procedures.Trata_Erros with the method name. Updates
            ' already executed before the error are not undone here.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the receipts of the installment selected in the parent grid (CD_LANCAMENTO and
    ''' NR_PARCELA) into dgv_Detalhamento and the navigator, then puts that installment's VL_SALDO
    ''' in ed_VlSaldo. Ds_Pesquisa is cleared first, so each call replaces the previous rows rather
    ''' than adding to them.
    ''' </summary>
    Private Sub Carrega_Recebimentos()
        Try
            Dim Comando As String
            '
            st_Status.Text = "Aguarde... Pesquisando Contas a Receber."
            ' Lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()
            '
            'Instanciando o Objeto
            Dim TbAux As New ADODB.Recordset
            '
            'Loading
            Call Procedures.Loading_Inicia()
            '
            'Limpando o Dataset
            Ds_Pesquisa.Clear()
            '
            Comando = "SELECT CD_LANCAMENTO, " & _
                      "NR_PARCELA, " & _
                      "CD_ITEM, " & _
                      "CD_CONTA_CORRENTE, " & _
                      "DS_CONTA_CORRENTE, " & _
                      "CD_EMPRESA, " & _
                      "DT_PAGAMENTO, " & _
                      "VL_PAGAMENTO, " & _
                      "VL_JURO, " & _
                      "VL_DESCONTO, " & _
                      "VL_VARIACAO, " & _
                      "NR_CHEQUE " & _
                      "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " & _
                      "WHERE CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_LANCAMENTO").Value & " AND " & _
                      "NR_PARCELA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value
            '
            Dt_Adapter = New OleDb.OleDbDataAdapter(Comando, CnBanco.ConnectionString)
            ' The table name given to Fill is the one the binding below looks up, so the two
            ' strings must match.
            Dt_Adapter.Fill(Ds_Pesquisa, "SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS")
            '
            'Setando o DataSource
            Bs_Pesquisa.DataSource = Ds_Pesquisa
            ' Binding through Bs_Pesquisa lets nav_Bar and the grid share one current position.
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS").TableName
            nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Detalhamento.DataSource = Bs_Pesquisa
            '
            'Finalizando
            If dgv_Detalhamento.RowCount = 0 Then
                st_Status.Text = "Nenhum Registro Localizado."
            Else
                ' Row 0 is selected by default, so the saved Linha_Atual is reapplied only when it
                ' is past the first row. Because And does not short-circuit, both tests always
                ' run. A Linha_Atual at or beyond RowCount makes Rows() throw into the Catch.
                If dgv_Detalhamento.RowCount > 1 And Linha_Atual > 0 Then
                    dgv_Detalhamento.Rows(0).Selected = False
                    dgv_Detalhamento.Rows(Linha_Atual).Selected = True
                End If
                '
                dgv_Detalhamento.Focus()
                '
            End If
            '
            'Loading
            Call Procedures.Loading_Fim()
            '
            ed_VlSaldo.Text = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_SALDO", "TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("CD_LANCAMENTO").Value & " AND NR_PARCELA = " & frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("NR_PARCELA").Value, "", "", False)
            '
            Comando = String.Empty
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Records a credit-limit movement for the entity in ed_Entidade, but only when
    ''' TBL_ANALISE_CREDITO gives it a positive VL_LIMITE. A blank limit counts as 0 and writes
    ''' nothing. Example: "1500" passes the test, while "" and "0" skip the insert.
    ''' </summary>
    Private Sub Gera_Limite_Credito()
        Try
            ' Status goes to the main form's bar, not to this form's st_Status.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Entidade usa Limite Crédito."
            Application.DoEvents()
            '
            Dim Vl_Limite_Credito As String
            Dim Item_Limite_Credito As Long
            '
            Vl_Limite_Credito = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_LIMITE", "TBL_ANALISE_CREDITO", "CD_ENTIDADE = " & CLng(ed_Entidade.Text), "", "", False)
            '
            If Trim(Vl_Limite_Credito) = "" Then
                ' Assigning 0 to the String stores "0", so the comparison below converts it back
                ' to a number.
                Vl_Limite_Credito = 0
            End If
            '
            If Vl_Limite_Credito > 0 Then
                ' Only origins starting with "CR" check the parent row's
                ' X_MOVIMENTA_LIMITE_CREDITO flag; other origins always reach the insert.
                Select Case Mid(lab_Origem.Text, 1, 2)
                    Case "CR"
                        '
                        If frm_Financeiro_Baixa_Titulos.dgv_Contas_AReceber.CurrentRow.Cells("X_MOVIMENTA_LIMITE_CREDITO").Value = False Then
                            ' 48 is the exclamation-icon style. The Exit Sub after it leaves the
                            ' status bar showing the "Verificando" text, because the "Pronto" line
                            ' is skipped.
                            MsgBox("A Movimentação do Limite de Crédito não será Realizada de Acordo com as Configurações!", 48, My.Application.Info.Title)
                            Exit Sub
                        End If
                End Select
                '
                frm_Principal.st_Status.Text = "Aguarde... Gravando dados Limite Crédito."
                ' The new row takes its CD_ITEM from Funcoes.Busca_MaxItem for this entity. It is
                ' written with CD_ORIGEM 0 and is linked to the receipt by lançamento, installment
                ' and item. CDbl formats the amount with the current culture, so the comma is
                ' replaced to give SQL a dot decimal (1234,56 becomes 1234.56). The date is sent
                ' as a yyMMdd string.
                Application.DoEvents()
                '
                Item_Limite_Credito = Funcoes.Busca_MaxItem("CD_ITEM", "TBL_ENTIDADES_LIMITE_CREDITO", "CD_ENTIDADE = " & CLng(ed_Entidade.Text))
                '
                'TBL_ENTIDADES_LIMITE_CREDITO
                Call CnBanco.Execute("INSERT DBO.TBL_ENTIDADES_LIMITE_CREDITO " & _
                                        "(    CD_ENTIDADE," & _
                                        "                 CD_ITEM," & _
                                        "     CD_ORIGEM," & _
                                        " CD_LANCAMENTO_CR," & _
                                        "                  NR_PARCELA_BAIXA," & _
                                        "             CD_ITEM_BAIXA," & _
                                        "           CD_USUARIO," & _
                                        "             CD_USUARIOAT," & _
                                        "        DS_OBS," & _
                                        "                                   NR_DOCUMENTO," & _
                                        "                 VL_CREDITO," & _
                                        "                                               DT_LANCAMENTO)" & _
                                        "VALUES" & _
                                        "                                  (" & CLng(ed_Entidade.Text) & ", " & _
                                        Item_Limite_Credito & ", " & _
                                        "0,     " & _
                                        CLng(ed_Lancamento.Text) & ",     " & _
                                        CLng(ed_NrParcela.Text) & ", " & _
                                        CLng(ed_Item.Text) & ", " & _
                                        Variaveis.Codigo_Usuario & ", " & _
                                        Variaveis.Codigo_Usuario & ", " & _
                                        "'BAIXA DE TITULO DO CONTAS A RECEBER', " & _
                                        CLng(ed_Documento.Text) & ", " & _
                                        Replace(CDbl(txt_VlRecebido.Text), ",", ".") & ", " & _
                                        "'" & Format(CDate(ed_DtEmissao.Text), "yyMMdd") & "')")
            End If
            '
            frm_Principal.st_Status.Text = "Aguarde... Pronto."
            '
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Releases the form's recordsets on close. State 1 is ADO's open state, so only open
    ''' recordsets are closed, and each reference is cleared either way. frm_Chamou is reset and the
    ''' system menu is freed through Procedures.Libera_Form.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Fechando os Recordset
            If TbFinanceiroBaixaTitulos.State = 1 Then TbFinanceiroBaixaTitulos.Close()
            TbFinanceiroBaixaTitulos = Nothing
            '
            If TbFinanceiroBaixaTitulos_Total.State = 1 Then TbFinanceiroBaixaTitulos_Total.Close()
            TbFinanceiroBaixaTitulos_Total = Nothing
            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing
            Variaveis.frm_Chamou = String.Empty
            '
            'Libera Menu do Sistema
            Call Procedures.Libera_Form(Me)
            '
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the configured function keys in Variaveis to the form's actions. A key counts only
    ''' without Shift held. e.Handled stays False, so the key still reaches the focused control.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' New clears the form through Novo(0), then puts focus on the currency field if it can
            ' take it.
            If e.KeyCode = Variaveis.Cd_Novo And e.Shift = False Then
                '
                e.Handled = False
                Call Novo(0)
                If txt_Moeda.Enabled = True Then txt_Moeda.Focus()
                '
            ElseIf e.KeyCode = Variaveis.Cd_Salvar And e.Shift = False Then
                '
                e.Handled = False
                Call Gravar(0)
                '
            ElseIf e.KeyCode = Variaveis.Cd_Pesquisar And e.Shift = False Then
                '
                e.Handled = False
                '
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' An editable record counts as being edited when Editar is disabled and an
                    ' item is loaded. The user is then asked to save before searching, but only if
                    ' the permission row allows changes.
                    If Not btn_Editar.Enabled And Trim(ed_Item.Text) <> "" Then
                        ' 36 is the question icon (32) plus Yes/No buttons (4).
                        If MsgBox("Salvar Registro?", 36, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        Else
                            ' Declining the save clears the error marks, so the ErrorProvider
                            ' check that follows does not block the search.
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If
                '
                If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then Exit Sub
                '
                Variaveis.frm_Nome = Me.Name
                ' Reached only when the ErrorProvider check finds no errors. Localizar then runs
                ' after the centred search form, using frm_Nome set to this form's name.
                Call Procedures.Centra_Pesquisa(frm_PesqFinanceiro_Baixa_Titulos_Baixa, "frm_Financeiro_Baixa_Titulos_Baixa")
                Call Localizar()
                '
            ElseIf e.KeyCode = Variaveis.Cd_Imprimir And e.Shift = False Then
                '
                e.Handled = False
                Call Relatorio()
                '
            ElseIf e.KeyCode = Variaveis.Cd_Editar And e.Shift = False Then
                '
                e.Handled = False
                Call Alterar()
                '
            ElseIf e.KeyCode = Variaveis.Cd_Excluir And e.Shift = False Then
                '
                e.Handled = False
                Call Excluir()
                '
            ElseIf e.KeyCode = Variaveis.Cd_Cancelar And e.Shift = False Then
                '
                e.Handled = False
                If txt_Moeda.Enabled = True Then txt_Moeda.Focus()
                Call Cancelar()
                '
            ElseIf e.KeyCode = Variaveis.Cd_InfoTab And e.Shift = False Then
                '
                e.Handled = False
                Call Procedures.Informacao_Tabelas(Me, "", "")
                '
            ElseIf e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then
                '
                e.Handled = False
                Me.Close()
                '
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Each key press goes to Procedures.Enter_Tab for the form's Enter-to-next-field handling.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Procedures.Enter_Tab(Me, e)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
            "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' When the form was opened from a register screen with a searched code above 0, that record is
    ''' located at once. The Exit Sub then skips maximizing, so in that case the window keeps its
    ''' designed size.
    ''' </summary>
    Private Sub frm_Financeiro_Baixa_Titulos_Baixa_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Select Case Variaveis.frm_Nome
                Case "CHAMOU_CADASTRO"
                    '
                    If Variaveis.Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
                    '
            End Select
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & _
                    "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
