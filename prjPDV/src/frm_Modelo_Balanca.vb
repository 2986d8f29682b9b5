''' <summary>
''' Lets the operator choose how the scale is set up and then starts that setup. With the X_PCSCALE
''' option checked, confirming runs a fixed sequence: ConfiguraBalanca, then ObtemParametrosBalanca,
''' then ObtemNomeBalanca, but the last step runs only when the parameter read returns True. Whether
''' the Sclpars0.sys file exists in the application folder decides the route. If it exists,
''' Configura_Balanca runs the sequence directly. If not, Configura_Balanca hands off to
''' Cria_Configuracao_Modelo_Balanca, which first deletes any such file and then runs the same
''' sequence. Every handler passes exceptions to Trata_Erros with the message and the failing
''' method's name.
''' </summary>
Public Class frm_Modelo_Balanca
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            ' This branch keeps the form open. Only the other branch disposes it.
            If X_PCSCALE.Checked = True Then
                Configura_Balanca()
            Else
                ' Any other choice opens the separate configuration form, centred, and closes this
                ' one.
                Centra_Pesquisa_Sem_Maximizar(frm_Configura_Balanca)
                Me.Dispose()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_ModeloBalanca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter_Tab receives every key pressed on the form.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_ModeloBalanca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The title gets the standard message in parentheses only when the message is
            ' non-empty. For example, "Balança" with message "M" becomes "Balança (M)".
            If String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) = False Then
                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Dispose()
    End Sub

    Private Sub Configura_Balanca()
        Dim Status, Ret_Status As Object, Velocidade As Short, Handshaking As Integer
        Try
            Dim NomeBalanca As String = ""

            ' An existing Sclpars0.sys is reused as it is, so no earlier settings are discarded.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Sclpars0.sys") = True Then
                'Retorno da funçao de definiçao dos parâmetros da balanca
                Status = ConfiguraBalanca(0, Me.Handle.ToInt32())

                'Inicializa variaveis que serao utilizadas pela funçao strucPesagem
                NomeBalanca = New String(Char.MinValue, 50)

                'Obtem parametros da balanca armazenados no arquivo sclpars0.sys
                Status = ObtemParametrosBalanca(0, Ret_Status, Velocidade, Handshaking)
                ' ObtemParametrosBalanca must succeed before Ret_Status is passed on to read the
                ' name.
                If Status = True Then
                    ObtemNomeBalanca(Ret_Status, NomeBalanca)
                End If
            Else
                ' When the file is missing, the reset routine is used. Its delete step then has
                ' nothing to delete.
                Cria_Configuracao_Modelo_Balanca()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Cria_Configuracao_Modelo_Balanca()
        Dim Status, Ret_Status As Object, Velocidade As Short, Handshaking As Integer
        Try
            Dim NomeBalanca As String = ""

            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Sclpars0.sys") = True Then
                ' Deleting first makes ConfiguraBalanca start from no stored parameters.
                System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Sclpars0.sys")

                'Retorno da funçao de definiçao dos parâmetros da balanca
                Status = ConfiguraBalanca(0, Me.Handle.ToInt32())

                'Inicializa variaveis que serao utilizadas pela funçao strucPesagem
                NomeBalanca = New String(Char.MinValue, 50)

                'Obtem parametros da balanca armazenados no arquivo sclpars0.sys
                Status = ObtemParametrosBalanca(0, Ret_Status, Velocidade, Handshaking)
                If Status = True Then
                    ObtemNomeBalanca(Ret_Status, NomeBalanca)
                End If
            Else
                'Retorno da funçao de definiçao dos parâmetros da balanca
                Status = ConfiguraBalanca(0, Me.Handle.ToInt32())

                'Inicializa variaveis que serao utilizadas pela funçao strucPesagem
                NomeBalanca = New String(Char.MinValue, 50)

                'Obtem parametros da balanca armazenados no arquivo sclpars0.sys
                Status = ObtemParametrosBalanca(0, Ret_Status, Velocidade, Handshaking)
                ' This is the same guarded name lookup as the branch above.
                If Status = True Then
                    ObtemNomeBalanca(Ret_Status, NomeBalanca)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
