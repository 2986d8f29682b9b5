''' <summary>
''' Collects a quantity in a small dialog and writes it to a label on frm_Conferencias_Produtos. On
''' load it sets the menu images, menu tooltips and saved form settings, then normalizes the
''' quantity to three decimals. The same formatting runs when the field is validated and again
''' before confirming. Confirming through cmd_Calcular may first ask for authorization via
''' frm_Autoriza_Credito, and only then copies the text across and closes. The form shares frm_Nome
''' and frm_Chamou with other forms: it fills frm_Chamou when shown and clears both on close.
''' </summary>
Public Class frm_Conferencias_Produtos_Quantidades

#Region "Funcoes"

  Private Sub Carrega_Imagens()
    Try
      Me.bar_Menu.ImageList = frm_Principal.img_Menus

      ' Icons are picked by position in the shared frm_Principal image list, so reordering that
      ' list changes these buttons.
      Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
      Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
    Catch objErro As Exception
      Call Trata_Erros(objErro.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub Formata_Campos()
    Try
      Me.st_Pesquisa.Text = "Aguarde... Formatando Campos."
      Application.DoEvents()

      ' Empty or non-numeric text falls back to 1 so that CDbl on the next line cannot throw; for
      ' example, "abc" becomes 1 and is then shown as "1.000".
      If Not IsNumeric(Me.txt_NrQuantidade.Text) Then Me.txt_NrQuantidade.Text = 1
      ' The pattern keeps three decimals and groups thousands using the current culture's
      ' separators, so 1234.5 is shown as "1,234.500" under en-US.
      Me.txt_NrQuantidade.Text = Format(CDbl(Me.txt_NrQuantidade.Text), "#,###0.000")

      Me.st_Pesquisa.Text = "Pronto."
    Catch objErro As Exception
      Call Trata_Erros(objErro.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

#End Region

#Region "Formulario"

  Private Sub frm_Conferencias_Produtos_Quantidades_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    Try
      frm_Nome = String.Empty
      frm_Chamou = String.Empty
    Catch exc As Exception
      Call Trata_Erros(exc.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub frm_Conferencias_Produtos_Quantidades_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Try
      ' Only the Cd_Sair key without Shift closes the form, which is also the path btn_Sair
      ' reaches by simulating that key.
      If e.KeyCode = Variaveis.Cd_Sair And e.Shift = False Then e.Handled = False : Me.Close()
    Catch exc As Exception
      Call Trata_Erros(exc.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub frm_Conferencias_Produtos_Quantidades_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    Try
      'Tecla Enter
      Select Case Asc(e.KeyChar)
        ' Enter (13) is passed to Enter_Tab to move to the next field, and Escape (27) closes the
        ' form.
        Case 13
          Call Enter_Tab(Me, e)
        Case 27
          Me.Close()
      End Select
    Catch exc As Exception
      Call Trata_Erros(exc.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub frm_Conferencias_Produtos_Quantidades_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Try
      frm_Chamou = ""

      Call Carrega_Imagens()

      Call Dicas_BarraMenu(Me, bar_Menu)

      Call Carrega_Configuracoes_Formulario(Me)

      Call Formata_Campos()
    Catch objErro As Exception
      Call Trata_Erros(objErro.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

  Private Sub frm_Conferencias_Produtos_Quantidades_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    Try
      ' Load empties frm_Chamou, so here it normally becomes frm_Nome unless something set it in
      ' between.
      If frm_Chamou = "" Then frm_Chamou = frm_Nome
    Catch objErro As Exception
      Call Trata_Erros(objErro.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

#End Region

#Region "Botoes"

  Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Sair.Click
    Try
      ' Sends the Cd_Sair key instead of closing directly, so closing always goes through the
      ' KeyDown handler.
      SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")
    Catch exc As Exception
      Call Trata_Erros(exc.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

#End Region

#Region "Campos"

  Private Sub txt_NrQuantidade_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrQuantidade.GotFocus
    Call Procedures.ComFocus(Me.txt_NrQuantidade, "Informe a Quantidade.", 0)
  End Sub

  Private Sub txt_NrQuantidade_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrQuantidade.LostFocus
    Call Procedures.SemFocus(Me.txt_NrQuantidade, 1)
  End Sub

  Private Sub txt_NrQuantidade_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
    ' Each typed character is replaced by what NumerosD returns, given the text already in the
    ' focused control.
    e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
  End Sub

  Private Sub txt_NrQuantidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrQuantidade.Validating
    Try
      ' Text equal to Variaveis.txt_DescCampo is left as is, so it is not reset to 1 by
      ' Formata_Campos.
      If Me.txt_NrQuantidade.Text = Variaveis.txt_DescCampo Then Exit Sub
      Call Formata_Campos()
    Catch objErro As Exception
      Call Trata_Erros(objErro.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
    End Try
  End Sub

#End Region

  Private Sub cmd_Calcular_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Calcular.Click
    Call Formata_Campos()
    ' When the caller's btn_Digitar_Quantidade is checked, authorization is required first.
    ' frm_Chamou is set to this form's name before the call, and if X_Autorizou_Credito is False
    ' the dialog stays open and nothing is copied.
    If frm_Conferencias_Produtos.btn_Digitar_Quantidade.Checked = True Then
      frm_Chamou = Me.Name
      Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
      If X_Autorizou_Credito = False Then Exit Sub
    End If
    ' The formatted text is copied, not a numeric value.
    frm_Conferencias_Produtos.lbl_NrQuantidade.Text = Me.txt_NrQuantidade.Text
    Me.Close()
  End Sub

End Class
