''' <summary>
''' Records a manually issued invoice number against the current point of sale. Confirm checks the
''' typed number and the last coupon number shown on frm_Principal, writes the number to TBL_PDV
''' through a parameterized command, then calls GravarMD5 for that row. Errors are passed to
''' Trata_Erros, and each exit path clears Variaveis.frm_Chamou.
''' </summary>
Public Class frm_Informar_NF_Emitida_Manualmente
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            ' CDbl throws on empty or non-numeric text, so Catch handles it and the form stays
            ' open.
            If CDbl(txt_NroNota.Text) = 0 Then
                MsgBox("Número da Nota não pode ser Igual a Zero.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_NroNota.Focus()
                Exit Sub
            End If
            ' The coupon number is read from position 12 of the status text. Mid returns "" when
            ' the text is shorter than 12 characters, so such text is rejected.
            If Mid(frm_Principal.st_Ultimo_Cupom.Text, 12, 20) = "" Or Mid(frm_Principal.st_Ultimo_Cupom.Text, 12, 20) = "0" Then
                MsgBox("Número do Cupom Fiscal não pode ser Igual a Zero.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_NroNota.Focus()
                Exit Sub
            End If
            ' A negative number skips the update but still falls through to close the form.
            If CDbl(txt_NroNota.Text) > 0 Then
                Dim cmd As New ADODB.Command
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "UPDATE DBO.TBL_PDV SET NR_NOTA_EMITIDA_MANUAL = ? WHERE CD_PDV = ?"
                cmd.Parameters.Append(cmd.CreateParameter("NR_NOTA_EMITIDA_MANUAL", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, CDbl(txt_NroNota.Text)))
                cmd.Parameters.Append(cmd.CreateParameter("CD_PDV", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, frm_Principal.st_PDV.Text))
                cmd.Execute()
                ' The same point-of-sale code is passed as a filter text for TBL_PDV.
                Call GravarMD5(String.Format("CD_PDV = {0}", frm_Principal.st_PDV.Text), "TBL_PDV", "")
            End If
            Variaveis.frm_Chamou = ""

            Me.Dispose()
        Catch Exc As System.Exception
            Call Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Informar_NF_Emitida_Manualmente_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Variaveis.frm_Chamou = ""
        Call Libera_Form(Me)
    End Sub

    Private Sub frm_Informar_NF_Emitida_Manualmente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch Exc As System.Exception
            Call Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Informar_NF_Emitida_Manualmente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lets the form-level KeyPress see keys before the focused control, so Enter_Tab runs for
        ' every field.
        Me.KeyPreview = True
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Me.Dispose()
    End Sub

    Private Sub txt_NroNota_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NroNota.KeyPress
        ' Each typed character is replaced by whatever Funcoes.Numeros returns for its character
        ' code.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
End Class
