''' <summary>
''' Holds one result message and either shows it in a message box or hands it back as error text,
''' depending on the screen number and the failure flag.
''' </summary>
Public Class nfse_exibicao_retorno

    Public Ds_Software_NFSE As String = ""
    Public Nr_Tela_NFe As Long = 0
    Public Ds_Mensagem As String = ""
    Public Tipo_Mensagem As MsgBoxStyle
    Public X_Falha As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New( _
                  ByVal _Nr_Tela_NFe As Long, _
                  ByVal _Ds_Mensagem As String, _
                  ByVal _X_Falha As Boolean, _
                  ByVal _Tipo_Mensagem As MsgBoxStyle)

        MyBase.New()

        Nr_Tela_NFe = _Nr_Tela_NFe
        Ds_Mensagem = _Ds_Mensagem
        Tipo_Mensagem = _Tipo_Mensagem
        X_Falha = _X_Falha

    End Sub

    ''' <summary>
    ''' Erros is cleared first, so it stays empty for blank messages and non-failures; for example,
    ''' Nr_Tela_NFe 5 with X_Falha True returns Ds_Mensagem in Erros.
    ''' </summary>
    Public Sub Exibir_Mensagem(ByRef Erros As String)

        Try

            Erros = ""

            ' Verificando Mensagem
            If Trim(Ds_Mensagem) <> "" Then

                ' Localizando Formulario
                Select Case Nr_Tela_NFe
                    ' Zero, the field default, shows the message with the application title as
                    ' caption.
                    Case 0
                        ' Exibindo a Mensagem
                        MsgBox(Ds_Mensagem, Tipo_Mensagem, My.Application.Info.Title)
                    ' Any other screen number never shows a box, and only failures reach the
                    ' caller.
                    Case Else
                        ' Avaliar Retorno
                        If X_Falha Then Erros = Ds_Mensagem
                End Select

            End If

        Catch exc As Exception

            ' Exibir Mensagem de Erro.
            MsgBox(exc.Message, vbCritical, My.Application.Info.Title)

        End Try

    End Sub

End Class
