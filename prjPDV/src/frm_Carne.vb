' Captures a launch number typed or looked up by the user and leaves it in the shared
' Codigo_Pesquisado before the form disposes itself. Load resets that value to 0, builds the
' fiscal printer object and may append a standard message to the title. The key handler accepts
' digits only. Confirming stores the number only if the text is numeric. Cancelling leaves the 0
' from Load.
Imports Pririro.Fiscal.ECF

Public Class frm_Carne
    Dim ImpressoraECF As ImpressoraFiscal

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try

            ' Empty text also fails IsNumeric; Exit Try keeps the form open so the user can
            ' correct the entry.
            If Not IsNumeric(ed_Lancamento.Text) Then
                MsgBox("Número do Lançamento é Obrigatório.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Try
            End If

            Get_Dados_Padrao()

            ' A digit string too long for Long makes CLng throw; the Catch sends it to Trata_Erros
            ' and the form stays open.
            Codigo_Pesquisado = CLng(ed_Lancamento.Text)


            ed_Lancamento.Text = ""
            Me.Dispose()


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Carne_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Carne_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Reset before anything else, so closing by Cancel or the window leaves 0 rather than
            ' a value from an earlier use.
            Codigo_Pesquisado = 0

            ImpressoraECF = ImpressoraFiscal.Construir()

            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Codigo_Pesquisado is left untouched here, so it keeps whatever value it already holds.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Enter moves focus on to the next control. Only digits and Backspace are accepted; all
    ''' other keys, comma included, are dropped.
    ''' </summary>
    Private Sub txt_Documento_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ed_Lancamento.KeyPress
        Select Case e.KeyChar
            Case Is = Chr(Keys.Enter)
                SendKeys.Send("{TAB}")
            Case "0" To "9"
                e.Handled = False
            Case Is = Chr(Keys.Back)
                e.Handled = False
            Case Is = ","
                e.Handled = True
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        frm_Chamou = Me.Name

        Centra_Pesquisa(frm_PesqFinanceiro_Titulos_AReceber, "frm_Financeiro_Titulos_AReceber")
    End Sub
End Class
