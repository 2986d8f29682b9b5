' Runs the installment screen for one invoice. Form events load permissions, billing settings and
' header data, and keyboard shortcuts dispatch to the form's record actions. Toolbar buttons send
' the matching shortcut key with SendKeys, so clicks and keystrokes both pass through the KeyDown
' handler. Two ADODB recordsets are bound to the shared connection CnBanco when the form is shown,
' and they are closed with TbPermissoes when it closes. Closing can be refused while the
' installment total differs from the invoice total, or while unsaved changes remain. Most handlers
' report exceptions to Trata_Erros with the method name instead of letting them propagate.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Imports Microsoft
Imports jalneMex
Imports MivorioEmpresarial_PDV_Utilitarios

Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renumbers this invoice's installments as 1..n in the order of their stored numbers. For
    ''' example, stored numbers 1, 3, 4 become 1, 2, 3. A non-numeric ed_Lancamento makes
    ''' CLng throw, and the error goes to Trata_Erros with nothing updated.
    ''' </summary>
    Private Sub Atualiza_Numero_Parcelas()
        ' Ascending order makes the in-place renumbering safe: each new number is never above the
        ' stored one, and lower slots were already vacated. So with stored numbers 1, 3, 4, the
        ' update 4→3 runs only after 3 has become 2.
        Try
            Dim RsTemp As New ADODB.Recordset
            Dim Tabela1 As ADODB.Recordset

            ' Tabela1 refers to the same recordset object as RsTemp, so Abrir_RecordSet opening
            ' RsTemp is what the With block then reads.
            Tabela1 = RsTemp
            With Tabela1
                .ActiveConnection = CnBanco
                ' A client-side cursor gives a real RecordCount and a local snapshot, so the
                ' UPDATEs sent below do not disturb the rows being iterated.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Dim Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " &
                          "WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") " &
                          "ORDER BY NR_PARCELA"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsTemp, Sql)

                Sql = String.Empty

                If .RecordCount > 0 Then
                    Dim Cont As Integer = 1

                    .MoveFirst()

                    While Not .EOF
                        ' Rows are matched by their old NR_PARCELA, so two rows sharing a stored
                        ' number would both receive the same new number.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " &
                                        "SET NR_PARCELA = " & Cont & " " &
                                        "WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ") AND " &
                                        "(NR_PARCELA = " & .Fields("NR_PARCELA").Value & ")")
                        Cont += 1
                        .MoveNext()
                    End While
                End If

                .Close()
            End With

            RsTemp = Nothing
            Tabela1 = Nothing
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Non-numeric totals are reset to 0 before formatting, so "abc" becomes "0" and then the
    ''' "Standard" form, two decimals with grouping per the current culture. Application.DoEvents
    ''' lets the status text repaint first.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If Not IsNumeric(ed_VlTotal.Text) Then
                ed_VlTotal.Text = 0
            End If

            If Not IsNumeric(txt_VlParcela.Text) Then
                txt_VlParcela.Text = 0
            End If

            If Not IsNumeric(ed_VlLancamento.Text) Then
                ed_VlLancamento.Text = 0
            End If

            ed_VlLancamento.Text = Format(ed_VlLancamento.Text, "Standard")
            txt_VlParcela.Text = Format(txt_VlParcela.Text, "Standard")
            ed_VlTotal.Text = Format(ed_VlTotal.Text, "Standard")

            st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            ' Only the first three columns are aligned. A grid with fewer columns throws here, and
            ' the error goes to Trata_Erros.
            dgv_Detalhamento.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Detalhamento.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' With automatic generation off, binding a data source adds no columns beyond those
            ' defined on the grid.
            dgv_Detalhamento.AutoGenerateColumns = False
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_FormClosed(sender As Object, e As FormClosedEventArgs) _
        Handles Me.FormClosed
        Try
            ' State 1 is ADO's open state; only open recordsets are closed, because closing a
            ' closed one raises an error.
            If TbNotaFaturamentoParcelas.State = 1 Then TbNotaFaturamentoParcelas.Close()
            TbNotaFaturamentoParcelas = Nothing

            If TbNotaFaturamento_Total.State = 1 Then TbNotaFaturamento_Total.Close()
            TbNotaFaturamento_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            Libera_Form(Me)
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_KeyDown(sender As Object, e As KeyEventArgs) _
        Handles Me.KeyDown
        Try
            ' Each branch fires only when Shift is not held, and leaves e.Handled False so the key
            ' keeps propagating.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                e.Handled = False

                Novo(0)

                ' Focus moves to the installment value after Novo, so its enabled state is checked
                ' after Novo has run.
                If txt_VlParcela.Enabled Then txt_VlParcela.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False

                Gravar(0)
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False

                Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False

                Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                e.Handled = False

                Excluir()
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False

                ' Focus is placed before Cancelar runs, the reverse of the Novo branch.
                If txt_VlParcela.Enabled Then txt_VlParcela.Focus()

                Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False

                Informacao_Tabelas(Me, "TBL_NOTAS_FATURAMENTO_PARCELAS", "SEL_NOTAS_FATURAMENTO_PARCELAS")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False

                Close()
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_Shown(sender As Object, e As EventArgs) _
        Handles Me.Shown
        Try
            ' Permissions are loaded first because FormClosing later reads
            ' TbPermissoes.Fields("X_Alterar").
            Get_Permissao_Usuario(TbPermissoes, Me)  ' Obter as permissões do usuário.
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)
            Cria_TxtFoco(Me)

            ' Configuração Banco de Dados
            With TbNotaFaturamentoParcelas
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With TbNotaFaturamento_Total
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Ds_Config As New DataSet
            Ds_Config = Get_Configuracoes_Faturamento()

            ' The two billing flags are taken as strings from the first row of the first table; if
            ' no table or row comes back, they keep their earlier values.
            If Ds_Config.Tables.Count > 0 Then
                If Ds_Config.Tables(0).Rows.Count > 0 Then
                    X_Validar_Melhor_Forma_Pagamento = Ds_Config.Tables(0).Rows(0)(
                        "X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO").ToString
                    X_Deduzir_Desconto_Financeiro = Ds_Config.Tables(0).Rows(0)(
                        "X_DEDUZIR_PR_DESCONTO_FINANCEIRO").ToString
                End If
            End If

            ' The header is loaded before Novo(0) and loaded again below, after the lookup branch.
            Carrega_Dados_Cabecalho()

            Novo(0)
            Alinha_Header()

            Dim Chamada = Variaveis.frm_Nome

            Select Case Chamada
                ' When the caller name is "CHAMOU_CADASTRO" and a code is set, Localizar runs and
                ' the handler exits. That skips the totals, the status check and the window
                ' maximize.
                Case "CHAMOU_CADASTRO"
                    If Codigo_Pesquisado > 0 Then
                        Call Localizar()
                        Exit Sub
                    End If
            End Select

            Carrega_Dados_Cabecalho()
            Carrega_Totais_Parcelas()

            ' For status codes 2 and 99, Codigo_Pesquisado is forced to 1 before Localizar runs.
            If Me.Dados_Cabecalho.Cod_Status.Text = "2" Or Me.Dados_Cabecalho.Cod_Status.Text = "99" Then
                ' Código do Status CANCELADO
                Codigo_Pesquisado = 1

                Localizar()
            End If

            Me.WindowState = FormWindowState.Maximized
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Try
            ' Stores the caller name at load time. Shown reads the same Variaveis.frm_Nome to
            ' choose its lookup path.
            frm_Detalhamento = Variaveis.frm_Nome
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Notas_Faturamento_Parcelas_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles Me.FormClosing
        Try
            ' An empty grid skips every check below, so no total comparison, save prompt or
            ' ErrorProvider check happens.
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            If Me.Dados_Cabecalho.Cod_Status.Text <> "2" And Me.Dados_Cabecalho.Cod_Status.Text <> "99" Then
                If Verifica_Parcelas(ed_FrPagto.Text) Then
                    ' Both totals are parsed with CDbl under the current culture. For example,
                    ' installments of 100.00 against a note of 100.01 cancel the close.
                    If CDbl(ed_VlTotal.Text) <> CDbl(Me.Dados_Cabecalho.Vl_Total.Text) Then
                        MsgBox("Valor das Parcelas não Confere com Total da Nota Fiscal.", vbCritical, My.Application.Info.Title)
                        st_Status.Text = "Pronto."
                        Application.DoEvents()

                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If


            ' The save prompt and error check run only for users whose permission row allows
            ' editing.
            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' A disabled Edit button is taken as the state in which the record has not been
                ' saved.
                If Not btn_Editar.Enabled = True Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", vbQuestion +
                                       vbYesNoCancel + vbDefaultButton3, My.Application.Info.Title)
                        Case vbYes
                            Gravar(0)
                        Case vbNo
                            frm_Principal.ErrorProvider.Clear()

                            ' On "No", the form disposes itself only when the close comes from its
                            ' MDI parent closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If

                        ' Cancel stops the close and returns before the ErrorProvider check below.
                        Case vbCancel
                            ' Caso CANCELE o preenchimento do formulário, temos o retorno abaixo:
                            e.Cancel = True
                            Exit Sub

                    End Select
                End If
                ' tratamento de erro
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the key name in braces for SendKeys. The keystroke goes to the active window and is
    ''' handled by the form's KeyDown on a later message, not within this click. The other buttons
    ''' below follow the same pattern with their own key codes.
    ''' </summary>
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Novo) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Editar) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Excluir) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As Object, e As EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Imprimir) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Salvar) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Cancelar) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Ajuda) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_InfoTab) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Sair) + "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlParcela_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlParcela.GotFocus
        ComFocus(txt_VlParcela, "Informa a Quantidade.", 0)
    End Sub

    Private Sub txt_VlParcela_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlParcela.KeyPress
        ' The typed character code and the control's current text go to Funcoes.NumerosD, and
        ' whatever code it returns replaces the keystroke.
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlParcela_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlParcela.LostFocus
        SemFocus(txt_VlParcela, 1)
    End Sub

    Private Sub txt_VlParcela_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlParcela.Validating
        Try
            ' Text equal to Variaveis.txt_DescCampo is left unformatted and unvalidated.
            If txt_VlParcela.Text = Variaveis.txt_DescCampo Then Exit Sub

            Formata_Campos()

            ' The formatted text is compared to 0 by implicit conversion. Only a positive value
            ' clears the field's error; zero or less leaves any existing error in place.
            If txt_VlParcela.Text > 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlParcela, "")
            End If

        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                       "Natureza do Evento: " +
                       System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtVencimento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.GotFocus
        ComFocus(txt_DtVencimento, "Data de Vencimento da Parcela.", 0)
    End Sub

    Private Sub txt_DtVencimento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtVencimento.LostFocus
        SemFocus(txt_DtVencimento, 1)
    End Sub

    Private Sub txt_DtVencimento_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtVencimento.Validating
        Try
            ' An empty date sets the error but does not cancel validation, so focus can still
            ' leave the field.
            If txt_DtVencimento.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")

                Exit Sub
            ElseIf Trim(txt_DtVencimento.Text) <> "" Then
                ' When Format_Data reports failure, validation is cancelled and focus stays in the
                ' field.
                If Not CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) Then
                    e.Cancel = True

                    Exit Sub
                End If
            End If

            ' The text reaching this point is converted implicitly to a date for the picker; text
            ' made only of spaces passes both checks and fails here, which is reported to
            ' Trata_Erros.
            dtp_Vencimento.Value = txt_DtVencimento.Text
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf +
                        "Natureza do Evento: " +
                        System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtVencimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtVencimento.KeyPress
        ' Each keystroke is filtered through Numeros by character code, and the returned code
        ' replaces the typed character.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
