''' <summary>
''' Lets the user pick a print style (graphic or matrix) and a destination (printer or screen), and
''' turns that choice into the shared codes Imp_Estilo and Imp_Destino. On load, the profile values
''' Imp_Estilo_Usuario and Imp_Destino_Usuario preselect the options. Depending on frm_Nome and
''' X_Configurar_Impressao, the form may call Imprimir straight away and close without user input.
''' Imprimir alone writes the codes, as 1 or 2; closing with Fechar or Escape after a normal load
''' leaves them at the 0 written by Load.
''' </summary>
Public Class frm_Configuracoes_Impressao

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Maps the two flags of the current TBL_CONFIGURACOES row onto the options: a True destination
    ''' checks Impressora, otherwise Video; a True style checks Matricial, otherwise Grafica.
    ''' </summary>
    Private Sub Carrega_Configuracoes()
        Try

            Dim rsCONFIGURACOES As New ADODB.Recordset

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configuracoes."
            ' DoEvents lets the status bar repaint before the query holds the UI thread.
            Application.DoEvents()

            With rsCONFIGURACOES
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                'Atenção: qualquer alteração verifique e override nas outras telas
                Dim Sql As String = "SELECT X_IMP_ESTILO, X_IMP_DESTINO FROM DBO.TBL_CONFIGURACOES"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = ""
                If rsCONFIGURACOES.Fields("X_IMP_DESTINO").Value = True Then
                    X_Impressora.Checked = True
                Else
                    X_Video.Checked = True
                End If
                If rsCONFIGURACOES.Fields("X_IMP_ESTILO").Value = True Then
                    X_Matricial.Checked = True
                Else
                    X_Grafica.Checked = True
                End If

                .Close()
            End With

        Catch ex As Exception
            ' Errors go to Trata_Erros with the method name appended; nothing here closes the
            ' form.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Configurar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Configurar.Click
        Try
            ' The dialog's result is not read, so it never changes the style or destination codes.
            PrintDialog.ShowDialog()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Configuracoes_Impressao_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            MyBase.Dispose()
            ' This runs on every close, whether from Imprimir, Fechar or Escape, so each of them
            ' passes through here.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Configuracoes_Impressao_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape closes without calling Imprimir, so the codes keep the 0 written at the end
            ' of Load.
            If e.KeyCode = Keys.Escape Then
                Me.Close()
                Me.Dispose()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Configuracoes_Impressao_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' From the transmit screen, the form prints at once when the profile destination is 1;
            ' from any other screen, it prints at once unless X_Configurar_Impressao is set.
            Select Case frm_Nome
                Case "frm_Principal_Transmitir"
                    If Imp_Destino_Usuario = 1 Then           'Padrao Impressora
                        ' The profile's choices are set on the buttons that Imprimir reads.
                        If Imp_Estilo_Usuario = 2 Then X_Matricial.Checked = True
                        X_Impressora.Checked = True
                        Imprimir()
                        ' Exit Sub skips the reset below, which would otherwise zero the codes
                        ' Imprimir just wrote. Example: profile style 2 and destination 1 check
                        ' Matricial and Impressora, so Imp_Estilo = 2 and Imp_Destino = 1.
                        Exit Sub
                    Else
                        'Carrega impressao do perfil padrao do usuario
                        If Imp_Estilo_Usuario = 2 Then
                            X_Matricial.Checked = True
                        End If

                        If Imp_Destino_Usuario = 1 Then           'Padrao 1 foi escolhido no frm_Usuario
                            X_Impressora.Checked = True
                        End If
                    End If
                Case Else

                    If Not X_Configurar_Impressao Then
                        If Imp_Estilo_Usuario = 2 Then X_Matricial.Checked = True
                        If Imp_Destino_Usuario = 1 Then X_Impressora.Checked = True
                        Imprimir()
                        Exit Sub
                    Else
                        'Carrega impressao do perfil padrao do usuario
                        If Imp_Estilo_Usuario = 2 Then
                            X_Matricial.Checked = True
                        End If

                        If Imp_Destino_Usuario = 1 Then           'Padrao 1 foi escolhido no frm_Usuario
                            X_Impressora.Checked = True
                        End If
                    End If

            End Select

            'Reset de imp_estilo e imp_destino
            Imp_Estilo = 0
            ' Reached only when the form stays open for the user; the codes remain 0 until
            ' Imprimir replaces them.
            Imp_Destino = 0

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            Imprimir()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Fechar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Fechar.Click
        Try
            Me.Close()
            ' Close raises FormClosed first, which writes "Pronto."; this line then overwrites it
            ' with the cancelled message.
            frm_Principal.st_Status.Text = "Pronto. Impressão Cancelada."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Imprimir()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Impressão."
            Application.DoEvents()

            ' Anything other than Grafica gives 2 and anything other than Impressora gives 2, so
            ' both codes end as 1 or 2.
            If X_Grafica.Checked Then
                Imp_Estilo = 1
            Else
                Imp_Estilo = 2
            End If
            If X_Impressora.Checked Then
                Imp_Destino = 1
            Else
                Imp_Destino = 2
            End If
            frm_Principal.st_Status.Text = "Pronto."
            Me.Close()
            Me.Dispose()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
