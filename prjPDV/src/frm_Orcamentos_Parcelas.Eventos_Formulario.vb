' Drives the installment screen of a quote through its form and control events: Load reads the
' quote configuration, Shown binds the recordsets to CnBanco, captures the calling form in
' frm_Chamou_Parcelas and loads header, totals and the payment method's minimum installment value,
' and FormClosed releases those recordsets. KeyDown is the one dispatcher for Novo, Gravar,
' Relatorio, Alterar, Excluir, Cancelar, table info and exit, and each toolbar button reaches it
' by sending its mapped key. FormClosing uses frm_Chamou_Parcelas to compare the installment total
' with the total on the calling form. Field handlers filter keystrokes, show focus hints and
' report errors through frm_Principal.ErrorProvider. Most handlers pass any exception, with the
' method name, to Trata_Erros.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Partial Public Class frm_Orcamentos_Parcelas
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Renumbers the quote's installments as 1, 2, 3… in their current NR_PARCELA order. For
    ''' example, after installment 2 of 1, 2, 3 is deleted, rows 1 and 3 are read, row 1 is set to 1
    ''' and row 3 to 2.
    ''' </summary>
    Private Sub Atualiza_Numero_Parcelas()
        Try
            ' Atualiza a numeração após excluir orçamento parcelado
            Dim TbOrcProd As New Recordset
            Dim SqlOrcProd As String

            With TbOrcProd
                ' A client-side cursor gives an accurate RecordCount and holds the rows in memory,
                ' so the UPDATEs sent through CnBanco below do not change the NR_PARCELA values
                ' being read here.
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Val turns a blank or non-numeric quote code into 0, so the query then matches quote
            ' 0 rather than failing.
            SqlOrcProd = "SELECT * FROM DBO.TBL_ORCAMENTOS_PARCELAS WHERE (CD_ORCAMENTO = " & CLng(Val(ed_Orcamento.Text)) & ") ORDER BY NR_PARCELA"
            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbOrcProd, SqlOrcProd)
            SqlOrcProd = ""
            If TbOrcProd.RecordCount > 0 Then

                ' Starts at 1 and goes up by one per row visited, whatever gaps the old numbering
                ' had.
                Dim X_NOVO_NR_PARCELA As Integer
                X_NOVO_NR_PARCELA = 1

                TbOrcProd.MoveFirst()
                Do While Not TbOrcProd.EOF

                    ' Grava novo número de parcela
                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS_PARCELAS SET " &
                                                     "NR_PARCELA = " & X_NOVO_NR_PARCELA &
                                                    " WHERE (CD_ORCAMENTO = " & CLng(Val(ed_Orcamento.Text)) & ") AND (NR_PARCELA = " & TbOrcProd.Fields("NR_PARCELA").Value & ")")

                    X_NOVO_NR_PARCELA += 1

                    TbOrcProd.MoveNext()
                Loop

            End If
            TbOrcProd.Close()

            TbOrcProd = Nothing

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub frm_Orcamentos_Parcelas_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' A State of 1 is the ADO open state. Only open recordsets are closed, because calling
            ' Close on a closed one raises an error.
            If TbOrcamentoParcelas.State = 1 Then
                TbOrcamentoParcelas.Close()
            End If
            TbOrcamentoParcelas = Nothing

            If TbOrcamento_Total.State = 1 Then
                TbOrcamento_Total.Close()
            End If
            TbOrcamento_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Libera_Form(Me)


        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Parcelas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Every shortcut fires only when Shift is not held. The key codes come from the shared
            ' Cd_ constants, so the buttons' SendKeys calls land in these same branches.
            If e.KeyCode = Cd_Novo And e.Shift = False Then

                e.Handled = False
                ' Clears the form for a new installment, then moves the cursor to the value field
                ' only if that field is enabled.
                Novo(0)
                If txt_VlParcela.Enabled = True Then
                    txt_VlParcela.Focus()
                Else
                End If

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = False Then

                e.Handled = False
                Gravar(0)

            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = False Then

                e.Handled = False
                Relatorio()

            ElseIf e.KeyCode = Cd_Editar And e.Shift = False Then

                e.Handled = False
                Alterar()

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = False Then

                e.Handled = False
                Excluir()

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = False Then

                e.Handled = False
                ' Focus goes to the value field before Cancelar runs, and only if that field is
                ' enabled.
                If txt_VlParcela.Enabled = True Then
                    txt_VlParcela.Focus()
                Else
                End If
                Cancelar()

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = False Then

                e.Handled = False
                Informacao_Tabelas(Me, "TBL_ORCAMENTOS_PARCELAS", "SEL_ORCAMENTOS_PARCELAS")

            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then

                e.Handled = False
                Me.Close()

            End If

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Parcelas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Parcelas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Permissions are loaded first. TbPermissoes is read later in FormClosing (X_Alterar)
            ' and is closed in FormClosed.
            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, Nav_Bar)

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Both recordsets are bound to the shared connection with client cursors here, not in
            ' Load, so they are ready before Novo, Localizar and the loading routines below run.
            With TbOrcamentoParcelas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            With TbOrcamento_Total
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' The global caller name is copied into this form's own variable and then cleared.
            ' FormClosing can still tell which quote form opened this one, and later reads of
            ' frm_Chamou will not see this caller.
            frm_Chamou_Parcelas = frm_Chamou
            frm_Chamou = ""

            Novo(0)

            Alinha_Header()

            ' When opened from a lookup with a code already chosen, the form locates that record
            ' and returns at once. This path skips the header, the totals, the minimum-value
            ' lookup and maximizing the window.
            Select Case frm_Nome
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Localizar()
                        Exit Sub
                    End If
            End Select

            Carrega_Dados_Cabecalho()

            Carrega_Totais_Parcelas()

            Dim X_FR_PAGTO As String
            ' Stays "0" when the caller is not one of the quote forms, so the lookup below then
            ' runs with CD_FORMA_PAGAMENTO = 0.
            X_FR_PAGTO = "0"
            Select Case frm_Chamou_Parcelas
                Case "frm_Orcamentos"
                    ' Status 2 on the calling quote (marked "Pedido Faturado" in FormClosing)
                    ' loads the existing installments through Localizar with Codigo_Pesquisado set
                    ' to 1. The payment method is read from the caller in either case.
                    If frm_Orcamentos.ed_Status.Text = 2 Then
                        Codigo_Pesquisado = 1
                        Localizar()
                    End If
                    X_FR_PAGTO = frm_Orcamentos.txt_FrPagto.Text

                ' Both balcão caller names read their status and payment method from
                ' frm_Orcamentos_Balcao.
                Case "frm_Orcamentos_Balcao", "frm_Orcamentos_Balcao_PDV"
                    If frm_Orcamentos_Balcao.ed_Status.Text = 2 Then
                        Codigo_Pesquisado = 1
                        Localizar()
                    End If
                    X_FR_PAGTO = frm_Orcamentos_Balcao.txt_FrPagto.Text
            End Select


            frm_Principal.st_Status.Text = "Aguarde... Buscando Valor Mínimo Fr. Pagto."
            ' Lets the main form repaint the status text before the lookup, which may block.
            Application.DoEvents()

            ' Carrega Valor Mínimo Forma Pagamento
            Vl_Minimo_Parcela = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, "", "VL_MINIMO_PARCELA", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & CLng(Val(X_FR_PAGTO)), "", "", False)

            Me.WindowState = FormWindowState.Maximized

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Parcelas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Carrega configuracoes de orcamentos
            Dim Ds_Config_Orc As New DataSet
            ' Only the first row of the first table is read. If the dataset has no table or no
            ' row, X_Validar_Melhor_Forma_Pagamento keeps its previous value.
            Ds_Config_Orc = Get_Configuracoes_Orcamentos()
            If Ds_Config_Orc.Tables.Count > 0 Then
                If Ds_Config_Orc.Tables(0).Rows.Count > 0 Then
                    X_Validar_Melhor_Forma_Pagamento = Ds_Config_Orc.Tables(0).Rows(0)("X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO").ToString
                End If
            End If

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Orcamentos_Parcelas_FormClosing(ByVal sender As Object,ByVal e As System.Windows.Forms.FormClosingEventArgs)Handles Me.FormClosing
        Try

            ' With no installments in the grid, the form closes without the total check or the
            ' unsaved-changes prompt.
            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            ' Verifica se o número de parcelas é maior que 1
            If Verifica_Parcelas(ed_FrPagto.Text) Then

                If frm_Chamou_Parcelas = "frm_Orcamentos" Then
                    If frm_Orcamentos.ed_Status.Text <> 2 Then   ' Pedido Faturado
                        ' The totals are compared as Doubles and must match exactly. For example,
                        ' installments of 33.33 × 3 = 99.99 against a quote total of 100.00 show
                        ' the message and keep the form open. The check is skipped when the
                        ' calling quote has status 2.
                        If CDbl(ed_VlTotal.Text) <> CDbl(frm_Orcamentos.ed_VlTotal.Text) Then
                            MsgBox("Valor da Parcelas não Confere com Total do Orçamento.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            st_Status.Text = "Pronto."
                            Application.DoEvents()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                ElseIf frm_Chamou_Parcelas = "frm_Orcamentos_Balcao" Or frm_Chamou_Parcelas = "frm_Orcamentos_Balcao_PDV" Then
                    If frm_Orcamentos_Balcao.ed_Status.Text <> 2 Then   ' Pedido Faturado
                        ' Balcão quotes are compared against their ed_VlTotalNF field, not
                        ' ed_VlTotal.
                        If CDbl(ed_VlTotal.Text) <> CDbl(frm_Orcamentos_Balcao.ed_VlTotalNF.Text) Then
                            MsgBox("Valor da Parcelas não Confere com Total do Orçamento.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            st_Status.Text = "Pronto."
                            Application.DoEvents()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                End If

            End If

            ' The unsaved-record prompt and the final error check apply only to users with
            ' X_Alterar permission. Other users close without them.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' The form treats a disabled Edit button as a record still open for editing, which
                ' triggers the save prompt. Cancel is the default button.
                If Not btn_Editar.Enabled Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub

                        Case MsgBoxResult.Yes
                            Gravar(0)

                        Case MsgBoxResult.No
                            frm_Principal.ErrorProvider.Clear()

                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                ' When the MDI parent is closing and the user discards changes,
                                ' the form is disposed here.
                                Me.Dispose()
                            End If
                    End Select
                End If

                ' After Yes or No, the close decision is replaced by the result of
                ' Verifica_ErrorProvider. If it returns True, for example when Gravar leaves a
                ' field error, the form stays open.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

            End If

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Novo_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Novo.Click
        Try
            ' Each toolbar button sends the key mapped to its action, so a click follows the same
            ' KeyDown path as pressing the shortcut.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Editar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Excluir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Imprimir.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Salvar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Cancelar.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Ajuda.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Informacao.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object,ByVal e As System.EventArgs)Handles btn_Sair.Click
        Try
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_GotFocus(ByVal sender As Object,ByVal e As System.EventArgs)Handles txt_VlParcela.GotFocus
        Try
            ComFocus(txt_VlParcela, "Informa a Quantidade.", 0)

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_KeyPress(ByVal sender As Object,ByVal e As System.Windows.Forms.KeyPressEventArgs)Handles txt_VlParcela.KeyPress
        ' NumerosD receives the typed character code and the current text of the active control.
        ' The code it returns replaces the keystroke.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlParcela_LostFocus(ByVal sender As Object,ByVal e As System.EventArgs)Handles txt_VlParcela.LostFocus
        Try
            SemFocus(txt_VlParcela, 1)

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_Validating(ByVal sender As Object,ByVal e As CancelEventArgs)Handles txt_VlParcela.Validating
        Try
            ' When the text equals txt_DescCampo, formatting and the error update are skipped.
            If txt_VlParcela.Text = txt_DescCampo Then
                Exit Sub

            Else
                ' Formata_Campos runs before the numeric test, which reads the formatted text.
                ' Text that CDbl cannot convert raises an error that goes to Trata_Erros.
                Formata_Campos()

                ' A positive value clears the field's error. Zero or a negative value leaves any
                ' existing error as it is.
                If CDbl(txt_VlParcela.Text) > 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "")
                Else
                End If
            End If

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtVencimento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtVencimento.GotFocus
        ComFocus(txt_DtVencimento, "Data de Vencimento da Parcela.", 0)
    End Sub

    Private Sub txt_DtVencimento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtVencimento.LostFocus
        SemFocus(txt_DtVencimento, 1)
    End Sub

    Private Sub txt_DtVencimento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_DtVencimento.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter offers to save when the date is blank or when Format_Data accepts it. The
            ' prompt defaults to No, so pressing Enter twice does not save.
            If Trim(txt_DtVencimento.Text) = "" OrElse CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) Then
                If MsgBox("Confirma Gravar Parcela?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Gravar(0)
                End If
            End If
        End If
    End Sub

    Private Sub txt_DtVencimento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtVencimento.KeyPress
        ' Numeros filters the typed character and returns the code that replaces it, so only the
        ' characters it allows reach the date field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtVencimento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtVencimento.Validating
        Try
            ' An empty date only sets the required-field error and does not cancel validation, so
            ' focus can still leave the field.
            If txt_DtVencimento.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
            ElseIf Trim(txt_DtVencimento.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) Then
                    e.Cancel = True
                End If
            End If

        Catch Ex As Exception '' captura qualquer exceção
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
