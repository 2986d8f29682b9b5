' Checks the wallet and payment-method codes typed on the SPED import form, looks up their
' descriptions, and opens a shared search form for them. Each code box is wired the same way.
' GotFocus and LostFocus call ComFocus and SemFocus, KeyPress passes keys through Numeros, and the
' key held in Cd_Campo_Pesq runs the matching button handler. Validating queries CnBanco and fills
' the description label beside the box. Each button writes its own suffix into the shared frm_Nome
' before calling Centra_Pesquisa, and every handler sends exceptions to Trata_Erros with its
' method name appended.
Imports ADODB
Imports System.Windows.Forms.DataGridViewCellStyle
Imports System.Drawing.Drawing2D
Imports nMivorio.Utils.Text.Lingua
Imports System.ComponentModel
Imports Mivorio.Empresarial.Repositorio.Mensagens

Partial Public Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty or non-numeric code only shows the error and clears the label, without setting
    ''' e.Cancel, so focus can still leave the box. Text equal to txt_DescCampo is accepted as is.
    ''' Only a numeric code that finds no row cancels validation and keeps the user in the field.
    ''' </summary>
    Private Sub txt_FormaPagamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_FormaPagamento.Validating
        Try
            If txt_FormaPagamento.Text = "" Then
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FormaPagamento.Text = ""
            ElseIf txt_FormaPagamento.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_FormaPagamento.Text) Then
                ' DoEvents lets the status bar repaint with the waiting message before the query
                ' blocks the UI thread.
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim rs As New Recordset
                rs.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real number of rows, which the
                ' zero test below depends on to detect a missing code.
                rs.CursorLocation = CursorLocationEnum.adUseClient
                ' The text passed IsNumeric, and CDec parses it with the current culture. ToString
                ' with the invariant culture then writes it with a dot, so "3,5" typed under a
                ' comma-decimal culture becomes 3.5 in the SQL.
                Dim sql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                          "WHERE CD_FORMA_PAGAMENTO = " & CDec(txt_FormaPagamento.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                rs.Open(sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                sql = ""
                ' A code that matches no row shows the error and sets e.Cancel. A match clears any
                ' earlier error message on the box.
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "Nenhuma Forma de Pagamento com este Código")
                    e.Cancel = True
                Else
                    ' Only the first returned row is read, so if several rows share a code, the
                    ' first description is shown.
                    lbl_FormaPagamento.Text = rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "")
                End If
                Finally
                    ' Finally closes the recordset even if reading the field throws. The exception
                    ' then reaches the outer Catch.
                    rs.Close()
                    rs = Nothing
                End Try
            Else
                lbl_FormaPagamento.Text = ""
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As System.Exception
            ' The event name is added to the message so the error report shows which handler
            ' failed.
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_FormaPagamento_Click(sender As System.Object, e As System.EventArgs) Handles btn_FormaPagamento.Click
        Try
            ' The suffix written into the shared frm_Nome is the only thing that differs between
            ' this button and the two Diversos buttons.
            frm_Nome = Me.Name + "_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SPED", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Carteira_Diversos_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Diversos.GotFocus
        ComFocus(txt_Carteira_Diversos, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_Diversos_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Diversos.LostFocus
        SemFocus(txt_Carteira_Diversos, 1)
    End Sub

    Private Sub txt_Carteira_Diversos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira_Diversos.KeyPress
        ' Each typed character is turned into its code, mapped by Numeros, and turned back into a
        ' character. Whatever Numeros returns replaces the key the user pressed.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_Diversos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira_Diversos.KeyDown
        Try
            ' Cd_Campo_Pesq holds the key code that opens the search.
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The KeyEventArgs goes in as the click's EventArgs, which is valid because the
                ' click handler does not read its arguments.
                btn_Carteira_Diversos_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the payment-method check above, but it reads TBL_FINANCEIRO_CARTEIRA and
    ''' writes DS_CARTEIRA to lbl_Carteira_Diversos. An empty or non-numeric code again leaves focus
    ''' free to move.
    ''' </summary>
    Private Sub txt_Carteira_Diversos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira_Diversos.Validating
        Try
            If txt_Carteira_Diversos.Text = "" Then
                Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Código da Carteira é Obrigatório.")
                lbl_Carteira_Diversos.Text = ""
            ElseIf txt_Carteira_Diversos.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Carteira_Diversos.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim rs As New Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = CursorLocationEnum.adUseClient
                ' The code goes through CDec and the invariant culture, as in the payment-method
                ' query, so the decimal separator in the SQL is always a dot.
                Dim sql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA " &
                          "WHERE CD_CARTEIRA = " & CDec(txt_Carteira_Diversos.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                rs.Open(sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                sql = String.Empty
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Nenhuma Carteira com este Código.")
                    ' Cancelling keeps focus in the wallet box until a code that exists is entered
                    ' or the box is cleared.
                    e.Cancel = True
                Else
                    lbl_Carteira_Diversos.Text = rs.Fields("DS_CARTEIRA").Value
                    Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "")
                End If
                Finally
                    rs.Close()
                    rs = Nothing
                End Try
            Else
                lbl_Carteira_Diversos.Text = ""
                Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Código da Carteira é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Carteira_Diversos_Click(sender As Object, e As System.EventArgs) Handles btn_Carteira_Diversos.Click
        Try
            ' This suffix in frm_Nome marks the wallet search among the values set by the other
            ' buttons in this form.
            frm_Nome = Me.Name + "_Diversos_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Diversos.GotFocus
        ComFocus(txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Diversos.LostFocus
        SemFocus(txt_Forma_Pagamento_Diversos, 1)
    End Sub

    Private Sub txt_FormaPagamento_Diversos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Forma_Pagamento_Diversos.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FormaPagamento_Diversos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Forma_Pagamento_Diversos.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' This calls the Diversos payment button's handler, not btn_FormaPagamento_Click,
                ' so it writes a different value into frm_Nome.
                btn_FormaPagamento_Diversos_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_FormaPagamento_Diversos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Forma_Pagamento_Diversos.Validating
        Try
            ' Trim is applied only in this handler, so a box holding only spaces counts as empty
            ' here. In the other two boxes, such text is handled as non-numeric instead.
            If Trim(txt_Forma_Pagamento_Diversos.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento é Obrigatório.")
                lbl_Forma_Pagamento_Diversos.Text = ""
            ElseIf txt_Forma_Pagamento_Diversos.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Forma_Pagamento_Diversos.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim rs As New Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = CursorLocationEnum.adUseClient
                ' The query and table are the same as for txt_FormaPagamento, but the result fills
                ' lbl_Forma_Pagamento_Diversos.
                Dim sql As String = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                                    "WHERE CD_FORMA_PAGAMENTO = " & CDec(txt_Forma_Pagamento_Diversos.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                rs.Open(sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                sql = String.Empty
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Nenhuma Forma de Pagamento com este Código")
                    ' As in the other boxes, only a code that is not found blocks focus from
                    ' leaving.
                    e.Cancel = True
                Else
                    lbl_Forma_Pagamento_Diversos.Text = rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "")
                End If
                Finally
                    rs.Close()
                    rs = Nothing
                End Try
            Else
                lbl_Forma_Pagamento_Diversos.Text = ""
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_FormaPagamento_Diversos_Click(sender As System.Object, e As System.EventArgs) Handles btn_Forma_Pagamento_Diversos.Click
        Try
            ' The Diversos payment search gets its own frm_Nome suffix, distinct from the plain
            ' payment button's "_FormaPagto".
            frm_Nome = Me.Name + "_Diversos_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
