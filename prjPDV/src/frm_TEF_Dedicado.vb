' Runs a card (TEF) operation while this form is on screen. The form works through the shared
' TefDedicado object. On Shown, the value of TefDedicado.Funcao decides where the operator, fiscal
' date, time and, for payments, the coupon number come from. The form then calls the payment or
' administrative routine and closes itself once that call returns. While that routine runs, the
' buttons and Escape change shared state: Sim and Não store "0" or "1" in Ds_Retorno_SITEF, and
' every button clears X_Aguardar.
Imports ADODB

Public Class frm_TEF_Dedicado

    Const CP_NOCLOSE_BUTTON = &H200
    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get

            Dim m_Parametros_Tela As CreateParams = MyBase.CreateParams
            ' Adding class style &H200 disables the window's close box, so only the code can close
            ' this form.
            m_Parametros_Tela.ClassStyle = m_Parametros_Tela.ClassStyle Or CP_NOCLOSE_BUTTON
            Return m_Parametros_Tela

        End Get
    End Property

    Private Sub frm_TEF_Dedicado_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            ' Escape does not close the form. It only sets X_Continua to -1.
            TefDedicado.X_Continua = -1
        End If

    End Sub

    Private Sub btn_Sim_Click(sender As Object, e As EventArgs) Handles btn_Sim.Click

        ' Sim stores "0" as the answer before clearing the wait flag.
        Ds_Retorno_SITEF = "0" : TefDedicado.X_Aguardar = False

    End Sub

    Private Sub btn_Nao_Click(sender As Object, e As EventArgs) Handles btn_Nao.Click

        Ds_Retorno_SITEF = "1" : TefDedicado.X_Aguardar = False

    End Sub

    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click

        TefDedicado.X_Aguardar = False

    End Sub

    Private Sub frm_TEF_Dedicado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Enter_Tab(Me, e)

    End Sub

    Private Sub frm_TEF_Dedicado_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            ' Both information labels start empty, so no text from the designer or an earlier use
            ' is shown.
            lbl_Informacoes_Cliente.Text = ""
            lbl_Informacoes_Operador.Text = ""

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_TEF_Dedicado_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try

            Dim txt_Localiza As String

            ' Any Funcao other than these three cases sets nothing, and the form closes straight
            ' away.
            Select Case TefDedicado.Funcao

                Case -1

                    txt_Localiza = Busca_DataHora_Servidor(4)

                    ' Funcao -1 is switched to Pagamento, so later code sees a normal payment.
                    TefDedicado.Funcao = pdv_Transacao_Atual.Pagamento
                    TefDedicado.Operador = frm_Principal.st_Usuario.Text
                    ' The server value goes through CDate and then becomes an eight-digit yyyyMMdd
                    ' date and a six-digit 24-hour time, for example 2:07:09 PM becomes "140709".
                    TefDedicado.Data_Fiscal = Format(CDate(txt_Localiza), "yyyyMMdd")
                    TefDedicado.Horario = Format(CDate(txt_Localiza), "HHmmss")

                    'TEF DEDICADO - ( Operações SITEF ) - Pagamento de Cupom
                    TefDedicado.Efetua_Pagamento_TEF()

                Case pdv_Transacao_Atual.Pagamento

                    'TEF DEDICADO - ( Operações SITEF ) - Pagamento de Cupom

                    Dim rs_Localiza As New Recordset
                    txt_Localiza = ""

                    With rs_Localiza

                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseServer

                        ' If st_PDV holds no number, Val returns 0 and the query looks for CD_PDV
                        ' = 0.
                        txt_Localiza = "SELECT VL_TOTAL_CUPOM, NR_CUPOM_FISCAL, DT_CUPOM_FISCAL, HR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE CD_PDV = " & Val(frm_Principal.st_PDV.Text)

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs_Localiza, txt_Localiza)

                        txt_Localiza = String.Empty
                        ' Only the first row returned is used to fill the coupon data.
                        If .RecordCount > 0 Then

                            TefDedicado.Funcao = pdv_Transacao_Atual.Pagamento
                            TefDedicado.Cupom_Fiscal = .Fields("NR_CUPOM_FISCAL").Value
                            TefDedicado.Data_Fiscal = Format(.Fields("DT_CUPOM_FISCAL").Value, "yyyyMMdd")
                            TefDedicado.Horario = Format(.Fields("HR_CUPOM_FISCAL").Value, "HHmmss")
                            TefDedicado.Operador = frm_Principal.st_Usuario.Text

                        Else

                            ' With no coupon, the form closes and Exit Sub skips the payment, so
                            ' no TEF call is made.
                            MsgBox("NENHUM CUPOM LOCALIZADO!", vbExclamation, My.Application.Info.Title)
                            Me.Close()
                            .Close()
                            Exit Sub

                        End If

                        .Close()

                    End With

                    rs_Localiza = Nothing

                    TefDedicado.Efetua_Pagamento_TEF()

                Case pdv_Transacao_Atual.Supervisor

                    'TEF DEDICADO - ( Operações SITEF ) - Rotinas do Gerente e Financeiro
                    'TEF DEDICADO - ( Operações SITEF ) - Supervisor

                    txt_Localiza = Busca_DataHora_Servidor(4)

                    TefDedicado.Operador = frm_Principal.st_Usuario.Text
                    TefDedicado.Data_Fiscal = Format(CDate(txt_Localiza), "yyyyMMdd")
                    TefDedicado.Horario = Format(CDate(txt_Localiza), "HHmmss")
                    TefDedicado.Administrativo_SITEF()

            End Select

            ' This runs after whichever routine was chosen has returned, so the form stays open
            ' for the whole operation.
            Me.Close()

        Catch ex As Exception

            ' The error is reported with the method name, and the form closes because it has no
            ' close box of its own.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            Me.Close()

        End Try

    End Sub

End Class
