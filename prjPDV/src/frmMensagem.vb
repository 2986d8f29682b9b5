''' <summary>
''' Shows a modal message box with a caller-supplied title, message, an icon picked by type and one
''' to four buttons labelled from a string array, and can close itself after a delay. The
''' constructor only stores settings. Load then sets the text, icon and buttons, sizes the panels to
''' fit, selects the default button and locks the close command. Shown starts the timer, and each
''' Tick returns the default-button value as the DialogResult. With a single button, Escape and any
''' close give OK. With several buttons, closing is disabled so a button must be chosen. Arrow keys
''' move focus around the visible buttons and wrap at the ends.
''' </summary>
Public Class frmMensagem
    Public Sub New(TituloFormulario As String, Mensagem As String, ListaDescricaoBotoes As String(), TipoFormulario As MsgBoxTimerTipo, BotaoPadrao As MsgBoxTimerBotao, Timer As Long)
        InitializeComponent()

        ' An empty array is rejected because at least one button must exist for the dialog to
        ' return a result.
        If ListaDescricaoBotoes.Length = 0 Then
            Throw New Exception("A lista de descrições dos botões não pode estar vazia!")
        End If

        _botaoPadrao = BotaoPadrao
        _listaDescricaoBotoes = ListaDescricaoBotoes
        _mensagem = Mensagem
        _tipoFormulario = TipoFormulario
        _tituloFormulario = TituloFormulario
        _timer = Timer
    End Sub

#Region "Eventos"
    Private Sub frmMensagem_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This runs after the timer's Close, so with one button the result is always OK, even when
        ' the timer tried to set another default.
        If _listaDescricaoBotoes.Length = 1 Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub frmMensagem_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape is ignored when there are several buttons, which keeps the user from closing
        ' without choosing.
        If e.KeyCode = Keys.Escape AndAlso _listaDescricaoBotoes.Length = 1 Then
            Close()
        End If
    End Sub

    Private Sub frmMensagem_Load(sender As Object, e As EventArgs) Handles Me.Load
        CarregarConfiguracoesFormularios()
    End Sub

    Private Sub frmMensagem_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The countdown starts on Shown rather than Load, so it begins only once the form is on
        ' screen.
        HabilitarTimer()
    End Sub

    Private Sub timerFecharFormulario_Tick(sender As Object, e As EventArgs) Handles timerFecharFormulario.Tick
        DialogResult = _botaoPadrao
        Close()
    End Sub
#End Region

#Region "Métodos privados"
    Private Sub CarregarConfiguracoesFormularios()
        Text = _tituloFormulario

        lblMensagem.Text = _mensagem
        ' A label taller than 15 px sits at Y=26; a shorter one is moved down to Y=34.
        lblMensagem.Location = New Point(lblMensagem.Location.X, CInt(IIf((lblMensagem.Size.Height > 15), 26, 34)))
        lblMensagem.Font = SystemFonts.MessageBoxFont
        picIcone.Image = imlIcones.Images(_tipoFormulario)

        HabilitarBotoes()

        Dim alturaSuperior As Integer = 52
        Dim alturaFormulario As Integer = lblMensagem.Size.Height + alturaSuperior

        Dim larguraLateral As Integer = 91
        Dim larguraFormulario As Integer = lblMensagem.Size.Width + larguraLateral

        Dim larguraLateralBotoes As Integer = 32
        ' Each button slot is measured as pnlBotaoQuatro's width. For example, slots of 100 px and
        ' three buttons give 100*3+32 = 332.
        Dim larguraFormularioBotoes As Integer = pnlBotaoQuatro.Width * _listaDescricaoBotoes.Count + larguraLateralBotoes

        ' The wider of the text width and the button row width is used. For example, a 300x30
        ' label gives 391, which beats 332, so both panels become 391 wide and the button panel
        ' starts at 30+52 = 82.
        Dim larguraFinal As Integer = CInt(IIf(larguraFormulario < larguraFormularioBotoes, larguraFormularioBotoes, larguraFormulario))

        ' Necessário para calcular a largura correta do formulário momentaneamente.
        pnlMensagem.Height = alturaFormulario
        pnlMensagem.Width = larguraFinal

        pnlBotoes.Top = alturaFormulario
        pnlBotoes.Width = larguraFinal

        ' This must run after HabilitarBotoes, because it checks panel visibility to decide which
        ' button can take focus.
        SelecionarBotaoPadrao()
        ControlarBotaoFecharFormularioHabilitado()
    End Sub

    Private Sub ControlarBotaoFecharFormularioHabilitado()
        If _listaDescricaoBotoes.Count > 1 Then
            Try
                ' The Close item in the window's system menu is greyed. If the API call throws,
                ' the whole control box is hidden instead.
                EnableMenuItem(GetSystemMenu(Me.Handle.ToInt32, 0), SC_CLOSE, MF_GRAYED)
            Catch
                Me.ControlBox = False
            End Try
        End If
    End Sub

    Private Sub HabilitarBotoes()
        pnlBotaoUm.Visible = _listaDescricaoBotoes.Count >= 1
        pnlBotaoDois.Visible = _listaDescricaoBotoes.Count >= 2
        pnlBotaoTres.Visible = _listaDescricaoBotoes.Count >= 3
        ' This panel needs exactly four descriptions. The lower panels appear as soon as the count
        ' reaches their position.
        pnlBotaoQuatro.Visible = _listaDescricaoBotoes.Count = 4

        If pnlBotaoUm.Visible Then
            btnUm.Text = _listaDescricaoBotoes(0)
        End If
        If pnlBotaoDois.Visible Then
            btnDois.Text = _listaDescricaoBotoes(1)
        End If
        If pnlBotaoTres.Visible Then
            btnTres.Text = _listaDescricaoBotoes(2)
        End If
        If pnlBotaoQuatro.Visible Then
            btnQuatro.Text = _listaDescricaoBotoes(3)
        End If
    End Sub

    Private Sub HabilitarTimer()
        If _timer > 0 Then
            ' The Interval is in milliseconds. A value of zero or less leaves the timer off, so
            ' the form stays open until a button is used.
            timerFecharFormulario.Interval = CInt(_timer)
            timerFecharFormulario.Enabled = True
        End If
    End Sub

    Private Sub SelecionarBotaoPadrao()
        ' If the default names a hidden button, nothing is selected explicitly.
        Select Case _botaoPadrao
            Case MsgBoxTimerBotao.Um
                If pnlBotaoUm.Visible Then
                    btnUm.Select()
                End If
            Case MsgBoxTimerBotao.Dois
                If pnlBotaoDois.Visible Then
                    btnDois.Select()
                End If
            Case MsgBoxTimerBotao.Tres
                If pnlBotaoTres.Visible Then
                    btnTres.Select()
                End If
            Case MsgBoxTimerBotao.Quatro
                If pnlBotaoQuatro.Visible Then
                    btnQuatro.Select()
                End If
        End Select
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Every handled case returns True, so the arrow key is consumed and the base class never
        ' moves focus a second time. For example, with three buttons, Left on btnUm goes to
        ' btnTres, and Right on btnTres goes back to btnUm.
        If keyData = Keys.Up OrElse keyData = Keys.Right OrElse keyData = Keys.Down OrElse keyData = Keys.Left Then
            Select Case ActiveControl.Name
                Case "btnUm"
                    If keyData = Keys.Up OrElse keyData = Keys.Left Then
                        If pnlBotaoQuatro.Visible Then
                            btnQuatro.Focus()
                        ElseIf pnlBotaoTres.Visible Then
                            btnTres.Focus()
                        ElseIf pnlBotaoDois.Visible Then
                            btnDois.Focus()
                        End If
                    Else
                        If pnlBotaoDois.Visible Then
                            btnDois.Focus()
                        End If
                    End If

                    Return True
                Case "btnDois"
                    If keyData = Keys.Down OrElse keyData = Keys.Right Then
                        If pnlBotaoTres.Visible Then
                            btnTres.Focus()
                        Else
                            btnUm.Focus()
                        End If
                    Else
                        btnUm.Focus()
                    End If

                    Return True
                Case "btnTres"
                    If keyData = Keys.Down OrElse keyData = Keys.Right Then
                        If pnlBotaoQuatro.Visible Then
                            btnQuatro.Focus()
                        Else
                            btnUm.Focus()
                        End If
                    Else
                        btnDois.Focus()
                    End If

                    Return True
                Case "btnQuatro"
                    If keyData = Keys.Down OrElse keyData = Keys.Right Then
                        btnUm.Focus()
                    Else
                        btnTres.Focus()
                    End If

                    Return True
            End Select
        End If

        ' Other keys, and arrows pressed while no button is the active control, fall through to
        ' normal processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

#Region "Atributos privados"
    Private ReadOnly _botaoPadrao As MsgBoxTimerBotao
    Private ReadOnly _listaDescricaoBotoes As String()
    Private ReadOnly _mensagem As String
    Private ReadOnly _tipoFormulario As MsgBoxTimerTipo
    Private ReadOnly _tituloFormulario As String
    Private ReadOnly _timer As Long
    Private Const MF_BYCOMMAND As Integer = &H0
    Private Const MF_GRAYED As Integer = &H1
    ''' <summary>
    ''' This is the system command identifier of the window's Close item, which MF_GRAYED greys out.
    ''' </summary>
    Private Const SC_CLOSE As Integer = &HF060
#End Region

#Region "Métodos API"
    ''' <summary>
    ''' The second argument is passed as 0, so the call returns the window's current system menu
    ''' without resetting it.
    ''' </summary>
    Private Declare Function GetSystemMenu Lib "user32" (hwnd As Integer, revert As Integer) As Integer

    Private Declare Function EnableMenuItem Lib "user32" (menu As Integer, ideEnableItem As Integer, enable As Integer) As Integer
#End Region
End Class
