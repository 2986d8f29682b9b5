' Handles the keys and selections of the search window frm_PesqPadrao, whose text box txt_Texto
' holds the search term. Pesquisar runs when Enter is pressed in txt_Texto, or when cmb_Metodo
' changes while txt_Texto has non-blank text. The selected index of cmb_Campos decides how typed
' characters are converted and whether cmb_Metodo is enabled. Closing the form clears the shared
' frm_Nome and frm_Chamou values, and each handler passes its errors to Trata_Erros with its own
' name.
Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

    Private Sub frm_PesqPadrao_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqPadrao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                ' Enter (13) is marked as handled so the form takes no further action on it; the
                ' search itself runs from txt_Texto_KeyDown.
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Index 0 sends the character's code to Numeros and types the returned code
                    ' instead. Index 1 sends the character to Letras. Any other index, including
                    ' -1 when nothing is selected, leaves the key as typed.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = CChar(Letras(e.KeyChar))
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' The term is cleared on every field change, so text typed under the old
                    ' field's conversion is not kept.
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqPadrao_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Call Alinha_Header()
    End Sub

    ''' <summary>
    ''' Centres the headers of the designer columns (CD_CODIGO, DS_NOME) and keeps the grid to
    ''' them, as the other search windows do.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_CODIGO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_NOME").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' With auto-generation off, a bound data source fills only the designer columns and
            ' does not add a column for each source field.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
