' Runs the quote items form's close checks and the product code box's focus and key handling. On
' closing, a quote that has items must reach the minimum value set for the wallet chosen on the
' quote form. Then, for users allowed to edit, unsaved changes prompt a save, and error markers
' can still keep the form open. ValidateChildren is overridden so that these checks alone decide
' whether the close goes ahead.
Imports System.Windows.Forms

Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis/Recordset..."
    'Atribuição de Valores Recordset
#End Region

#Region "Funções/Subs..."

#Region "Outros..."
    Private Sub frm_Orcamentos_Itens_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim Vl_Minimo As String

            If dgv_Detalhamento.RowCount > 0 Then
                ' Val turns non-numeric wallet text into 0, so the lookup still receives a numeric
                ' condition.
                Vl_Minimo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "VL_MINIMO_ORCAMENTOS", "TBL_FINANCEIRO_CARTEIRA", "CD_CARTEIRA = " & Val(prj_PDV.frm_Orcamentos.txt_Carteira.Text), "", "", False)
                If Vl_Minimo > 0 Then
                    ' For example, a total of 80 against a minimum of 100 shows the message and
                    ' keeps the form open.
                    If CDbl(ed_TotalVl_Produtos.Text) < CDbl(Vl_Minimo) Then
                        MsgBox("Valor Total do Orçamento é Inferior ao Mínimo Configurado para a Carteira Atual." & Chr(13) & Chr(10) & "Verifique o Total do Orçamento!", 16, My.Application.Info.Title)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            If TbPermissoes.Fields("X_Alterar").Value = True Then
                ' A disabled edit button is treated as the form being in editing mode with unsaved
                ' changes.
                If Not btn_Editar.Enabled Then
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)
                        Case MsgBoxResult.Yes
                            Gravar(0)
                        Case MsgBoxResult.No
                            prj_PDV.frm_Principal.ErrorProvider.Clear()
                            ' The form is disposed here only when the MDI parent is closing.
                            If e.CloseReason = CloseReason.MdiFormClosing Then
                                Me.Dispose()
                            End If
                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If
                ' Reached after Yes or No, or when the form is not in editing mode; any marked
                ' error keeps the form open.
                e.Cancel = Verifica_ErrorProvider(Me, prj_PDV.frm_Principal.ErrorProvider)
            End If
        Catch ex As Exception
            ' An exception is reported with this event's name, and the close is not cancelled
            ' because of it.
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' disabled ones too, whose Validating would refill or refuse them): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function
#End Region

#Region "Controles..."

#Region "Produto..."
    'Controle de Foco
    Private Sub txt_Produto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Produto.GotFocus
        ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub
    Private Sub txt_Produto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Produto.LostFocus
        SemFocus(txt_Produto, 1)
    End Sub

    'Key Press
    Private Sub txt_Produto_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            'Chamada de Pesquisa por Campo
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search key opens the same product search as the button, passing on this key
                ' event.
                btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Each typed character is passed through Letras before it reaches the box.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
#End Region

#End Region

#End Region

End Class
