' Validates the payment-method code box on a title settlement form and offers a search button for
' it. On leaving the box, a numeric code is looked up among active, sale-only payment methods; a
' match fills the description label, while no match shows an error and keeps focus in the box.
Imports ADODB
Imports System.ComponentModel

Partial Public Class frm_Financeiro_Baixa_Titulos_Baixa
    Inherits System.Windows.Forms.Form

    Private Sub txt_FrPagto_Validating(sender As Object, e As CancelEventArgs) Handles txt_FrPagto.Validating
        Try
            ' Validation is skipped while the box still holds the placeholder text in
            ' Variaveis.txt_DescCampo.
            If txt_FrPagto.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_FrPagto.Text) Then
                Dim cd_FrPagto As Long
                ' IsNumeric accepts text such as "1.5" or numbers too large for a Long; these fail
                ' here and get the same not-found error.
                If Not Long.TryParse(txt_FrPagto.Text, cd_FrPagto) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                    e.Cancel = True
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                ' DoEvents lets the status text repaint before the query blocks.
                Application.DoEvents()

                Dim rs As New Recordset : Dim Sql As String
                Dim _rs As Recordset = rs
                With _rs
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is needed so that RecordCount below gives a real count.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The code is formatted with the invariant culture, so the SQL always holds a
                ' plain integer.
                Sql = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " + cd_FrPagto.ToString(System.Globalization.CultureInfo.InvariantCulture) + " AND (X_SOMENTE_VENDA = 1) AND (X_ATIVO = 1)"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rs, Sql)

                Sql = ""

                If _rs.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Nenhuma Forma de Pagamento com este Código")
                    ' Cancelling keeps focus in the box until a valid code is entered.
                    e.Cancel = True
                Else
                    lbl_FrPagto.Text = _rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                End If

                _rs.Close()
                rs = Nothing : _rs = Nothing
            Else
                ' Non-numeric text clears the label and the error without cancelling.
                lbl_FrPagto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_FrPagto_Click(sender As Object, e As EventArgs) Handles btn_FrPagto.Click
        Try
            frm_Nome = Me.Name + "_FrPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Forma_Pagamento")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
