''' <summary>
''' Collects a cash drawer model, port and two numeric values, then hands them to
''' Gaveta.Configura_Gaveta and closes the form. The port and both number fields must be numeric
''' before that call is made. The two number fields are prefilled on load, so only a cleared or
''' edited field can fail the check.
''' </summary>
Public Class frm_Configura_Gaveta

    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click
        Try
            'Valida os Campos Obrigatórios (Porta e Bits)
            If Not IsNumeric(txt_NrPorta.Text) Then
                MsgBox("Número do Lançamento é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If Not IsNumeric(txt_NrBits.Text) Then
                MsgBox("Número de Bits é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If Not IsNumeric(txt_NrBits2.Text) Then
                MsgBox("Número de Bits 2 é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' The port is passed as raw text, while the two bit fields are converted with CLng. A
            ' decimal entry such as "150,7" is rounded to 151. An out-of-range value throws, and
            ' the Catch block reports it.
            Gaveta.Configura_Gaveta(Me.cmb_Modelo.Text, Me.txt_NrPorta.Text, CLng(txt_NrBits.Text), CLng(txt_NrBits2.Text))
            ' This line is reached only if the call above did not throw, so on error the form
            ' stays open.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Only digits, backspace and comma get through. Enter is turned into a TAB keystroke to move
    ''' focus, and every other key is swallowed.
    ''' </summary>
    Private Sub txt_Documento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPorta.KeyPress
        Select Case (e.KeyChar)
            Case ChrW(Keys.Enter)
                SendKeys.Send("{TAB}")
            Case "0"c To "9"c
                ' Números permitidos...
                e.Handled = False
            Case ChrW(Keys.Back)
                e.Handled = False
            Case ","c
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Variavel para validar qual o formulario chamou a tela de Help de Pequisa.
        frm_Chamou = Me.Name
        Call Centra_Pesquisa(frm_PesqFinanceiro_Titulos_AReceber, "frm_Financeiro_Titulos_AReceber")
    End Sub

    Private Sub frm_Configura_Gaveta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Configura_Gaveta_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' These defaults mean the bit checks pass unless the user clears either field.
        txt_NrBits.Text = CStr(150)
        txt_NrBits2.Text = CStr(3500)
    End Sub
End Class
