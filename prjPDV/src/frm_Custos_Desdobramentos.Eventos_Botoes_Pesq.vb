' Handles this form's button, text box and grid events, keeping a cost value and its percentage of
' the total in ed_VlTotal in step, and hands the real work to shared routines. Toolbar buttons do
' not act directly; each sends a keystroke named by Busca_Descricao_Tecla, so the action runs
' wherever that keystroke is handled. The cost and percentage boxes recompute each other on
' validation and call Formata_Campos after each change, and Enter in the cost box also offers to
' save through Gravar. A grid double-click and the six search buttons first set shared state
' (Codigo_Pesquisado, Linha_Atual, frm_Nome, Me.Tag) and then call Localizar or Pesquisa. Most
' handlers send any exception to Trata_Erros with the handler's name and the form's name.
Partial Public Class frm_Custos_Desdobramentos
    Inherits System.Windows.Forms.Form

    Private Sub btn_Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            ' Wraps the key description in braces, the SendKeys syntax for named keys, so the
            ' click acts like pressing the print key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            ' GetCurrentMethod adds this handler's name to the message, so the error report shows
            ' which event failed.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salvar.Click
        Try
            ' Uses the same keystroke forwarding as the print button, here with the key code in
            ' Cd_Salvar.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' The exit button also only sends a keystroke, so closing follows the same path as
            ' pressing the key in Cd_Sair.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCusto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlCusto.GotFocus
        Try
            ' Shows the field's prompt when the box gains focus; the SemFocus call in LostFocus is
            ' its counterpart.
            ComFocus(txt_VlCusto, "Valor Unitário.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCusto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_VlCusto.KeyDown
        Try
        If e.KeyCode = Keys.Enter Then
            ' Sets the percentage to the cost's share of the total, so a cost of 250 against a
            ' total of 1000 gives 250 / 1000 * 100 = 25. Text that CDbl cannot parse throws and
            ' lands in the Catch, so nothing is saved.
            txt_NrPercentual.Text = CDbl(txt_VlCusto.Text) / CDbl(Me.ed_VlTotal.Text) * 100
            Formata_Campos()
            ' DefaultButton2 makes No the default, so an extra Enter keystroke declines the save
            ' rather than confirming it.
            If MsgBox("Confirma Gravar o Item?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                Call Gravar(0)
            End If
        End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCusto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlCusto.KeyPress
        ' NumerosD gets the typed character's code and the box's current text and returns the code
        ' to use instead, which replaces the keystroke; Me.ActiveControl is the box receiving the
        ' key.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlCusto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlCusto.LostFocus
        Try
            SemFocus(txt_VlCusto, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCusto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlCusto.Validating
        Try
            ' Leaves without recalculating when the box still holds the text in txt_DescCampo.
            If txt_VlCusto.Text = txt_DescCampo Then Exit Sub

            ' Repeats the calculation from the Enter path, so leaving the box by Tab or mouse also
            ' keeps the percentage in step.
            txt_NrPercentual.Text = CDbl(txt_VlCusto.Text) / CDbl(Me.ed_VlTotal.Text) * 100
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrPercentual_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPercentual.GotFocus
        Try
            ComFocus(txt_NrPercentual, "Informa a Quantidade.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrPercentual_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPercentual.KeyPress
        ' Filters keystrokes through NumerosD the same way as the cost box.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrPercentual_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPercentual.LostFocus
        Try
            SemFocus(txt_NrPercentual, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrPercentual_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPercentual.Validating
        Try
            If txt_NrPercentual.Text = txt_DescCampo Then Exit Sub

            ' When the percentage is positive, passes frm_Principal's ErrorProvider an empty
            ' message for this box; zero or negative values leave it unchanged.
            If CDbl(txt_NrPercentual.Text) > 0 Then
                Provider_Erro(My.Forms.frm_Principal.ErrorProvider, Me.txt_NrPercentual, "")
            End If

            ' Reverses the cost-to-percentage step, so a total of 1000 at 40 percent gives 1000 *
            ' 40 / 100 = 400. Setting txt_VlCusto.Text here does not run that box's Validating
            ' handler, which fires only when that box loses focus.
            txt_VlCusto.Text = CDbl(Me.ed_VlTotal.Text) * CDbl(txt_NrPercentual.Text) / 100
            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Centro_Custo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Centro_Custo.KeyDown
        Try
            ' Pressing the key in Cd_Campo_Pesq runs the same lookup as the cost-centre button,
            ' with the KeyEventArgs passed as its EventArgs argument.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Centro_Custo_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            ' Stops on an empty grid, where there is no current row to read.
            If Me.dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            ' Stores the item code and row index in shared fields before calling Localizar, so
            ' they hold the clicked row when it runs.
            Codigo_Pesquisado = Me.dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
            Linha_Atual = Me.dgv_Detalhamento.CurrentRow.Index

            Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesq_NotasDeEntrada_Click(sender As Object, e As EventArgs) Handles btn_Pesq_NotasDeEntrada.Click
        ' Pesquisa takes no arguments, so frm_Nome and Me.Tag carry the calling form and the kind
        ' of search to it. Each button sets its own code from "1" to "6"; this one uses "1".
        frm_Nome = Me.Name
        Me.Tag = "1"
        Pesquisa()
    End Sub
    Private Sub btn_Pesq_NotasDeVenda_Click(sender As Object, e As EventArgs) Handles btn_Pesq_NotasDeVenda.Click
        frm_Nome = Me.Name
        ' Sets code "2" before the same call.
        Me.Tag = "2"
        Pesquisa()
    End Sub
    Private Sub btn_Pesq_ContasPagar_Click(sender As Object, e As EventArgs) Handles btn_Pesq_ContasPagar.Click
        frm_Nome = Me.Name
        ' Sets code "3".
        Me.Tag = "3"
        Pesquisa()
    End Sub
    Private Sub btn_Pesq_ContasReceber_Click(sender As Object, e As EventArgs) Handles btn_Pesq_ContasReceber.Click
        frm_Nome = Me.Name
        ' Sets code "4".
        Me.Tag = "4"
        Pesquisa()
    End Sub
    Private Sub btn_Pesq_CaixaDiario_Click(sender As Object, e As EventArgs) Handles btn_Pesq_CaixaDiario.Click
        frm_Nome = Me.Name
        ' Sets code "5".
        Me.Tag = "5"
        Pesquisa()
    End Sub
    Private Sub btn_Pesq_Transferencias_Click(sender As Object, e As EventArgs) Handles btn_Pesq_Transferencias.Click
        frm_Nome = Me.Name
        ' Sets code "6", the last of the six codes these buttons use.
        Me.Tag = "6"
        Pesquisa()
    End Sub

End Class
