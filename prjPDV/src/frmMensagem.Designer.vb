<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMensagem
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMensagem))
        Me.pnlPrincipal = New System.Windows.Forms.Panel()
        Me.pnlBotoes = New System.Windows.Forms.Panel()
        Me.pnlBotaoUm = New System.Windows.Forms.Panel()
        Me.btnUm = New System.Windows.Forms.Button()
        Me.pnlBotaoDois = New System.Windows.Forms.Panel()
        Me.btnDois = New System.Windows.Forms.Button()
        Me.pnlBotaoTres = New System.Windows.Forms.Panel()
        Me.btnTres = New System.Windows.Forms.Button()
        Me.pnlBotaoQuatro = New System.Windows.Forms.Panel()
        Me.btnQuatro = New System.Windows.Forms.Button()
        Me.pnlMensagem = New System.Windows.Forms.Panel()
        Me.picIcone = New System.Windows.Forms.PictureBox()
        Me.lblMensagem = New System.Windows.Forms.Label()
        Me.timerFecharFormulario = New System.Windows.Forms.Timer(Me.components)
        Me.imlIcones = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlPrincipal.SuspendLayout()
        Me.pnlBotoes.SuspendLayout()
        Me.pnlBotaoUm.SuspendLayout()
        Me.pnlBotaoDois.SuspendLayout()
        Me.pnlBotaoTres.SuspendLayout()
        Me.pnlBotaoQuatro.SuspendLayout()
        Me.pnlMensagem.SuspendLayout()
        CType(Me.picIcone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.AutoSize = True
        Me.pnlPrincipal.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlPrincipal.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPrincipal.Controls.Add(Me.pnlBotoes)
        Me.pnlPrincipal.Controls.Add(Me.pnlMensagem)
        Me.pnlPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrincipal.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Size = New System.Drawing.Size(412, 116)
        Me.pnlPrincipal.TabIndex = 0
        '
        'pnlBotoes
        '
        Me.pnlBotoes.Controls.Add(Me.pnlBotaoUm)
        Me.pnlBotoes.Controls.Add(Me.pnlBotaoDois)
        Me.pnlBotoes.Controls.Add(Me.pnlBotaoTres)
        Me.pnlBotoes.Controls.Add(Me.pnlBotaoQuatro)
        Me.pnlBotoes.Location = New System.Drawing.Point(0, 67)
        Me.pnlBotoes.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBotoes.Name = "pnlBotoes"
        Me.pnlBotoes.Padding = New System.Windows.Forms.Padding(10, 12, 19, 11)
        Me.pnlBotoes.Size = New System.Drawing.Size(412, 49)
        Me.pnlBotoes.TabIndex = 1
        '
        'pnlBotaoUm
        '
        Me.pnlBotaoUm.Controls.Add(Me.btnUm)
        Me.pnlBotaoUm.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBotaoUm.Location = New System.Drawing.Point(9, 12)
        Me.pnlBotaoUm.Name = "pnlBotaoUm"
        Me.pnlBotaoUm.Size = New System.Drawing.Size(96, 26)
        Me.pnlBotaoUm.TabIndex = 1
        Me.pnlBotaoUm.Visible = False
        '
        'btnUm
        '
        Me.btnUm.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnUm.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnUm.Location = New System.Drawing.Point(8, 0)
        Me.btnUm.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnUm.Name = "btnUm"
        Me.btnUm.Size = New System.Drawing.Size(88, 26)
        Me.btnUm.TabIndex = 1
        Me.btnUm.Text = "BOTÃO 1"
        Me.btnUm.UseVisualStyleBackColor = True
        '
        'pnlBotaoDois
        '
        Me.pnlBotaoDois.Controls.Add(Me.btnDois)
        Me.pnlBotaoDois.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBotaoDois.Location = New System.Drawing.Point(105, 12)
        Me.pnlBotaoDois.Name = "pnlBotaoDois"
        Me.pnlBotaoDois.Size = New System.Drawing.Size(96, 26)
        Me.pnlBotaoDois.TabIndex = 2
        Me.pnlBotaoDois.Visible = False
        '
        'btnDois
        '
        Me.btnDois.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDois.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDois.Location = New System.Drawing.Point(8, 0)
        Me.btnDois.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnDois.Name = "btnDois"
        Me.btnDois.Size = New System.Drawing.Size(88, 26)
        Me.btnDois.TabIndex = 1
        Me.btnDois.Text = "BOTÃO 2"
        Me.btnDois.UseVisualStyleBackColor = True
        '
        'pnlBotaoTres
        '
        Me.pnlBotaoTres.Controls.Add(Me.btnTres)
        Me.pnlBotaoTres.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBotaoTres.Location = New System.Drawing.Point(201, 12)
        Me.pnlBotaoTres.Name = "pnlBotaoTres"
        Me.pnlBotaoTres.Size = New System.Drawing.Size(96, 26)
        Me.pnlBotaoTres.TabIndex = 3
        Me.pnlBotaoTres.Visible = False
        '
        'btnTres
        '
        Me.btnTres.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnTres.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTres.Location = New System.Drawing.Point(8, 0)
        Me.btnTres.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnTres.Name = "btnTres"
        Me.btnTres.Size = New System.Drawing.Size(88, 26)
        Me.btnTres.TabIndex = 1
        Me.btnTres.Text = "BOTÃO 3"
        Me.btnTres.UseVisualStyleBackColor = True
        '
        'pnlBotaoQuatro
        '
        Me.pnlBotaoQuatro.Controls.Add(Me.btnQuatro)
        Me.pnlBotaoQuatro.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBotaoQuatro.Location = New System.Drawing.Point(297, 12)
        Me.pnlBotaoQuatro.Name = "pnlBotaoQuatro"
        Me.pnlBotaoQuatro.Size = New System.Drawing.Size(96, 26)
        Me.pnlBotaoQuatro.TabIndex = 4
        Me.pnlBotaoQuatro.Visible = False
        '
        'btnQuatro
        '
        Me.btnQuatro.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.btnQuatro.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnQuatro.Location = New System.Drawing.Point(8, 0)
        Me.btnQuatro.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.btnQuatro.Name = "btnQuatro"
        Me.btnQuatro.Size = New System.Drawing.Size(88, 26)
        Me.btnQuatro.TabIndex = 1
        Me.btnQuatro.Text = "BOTÃO 4"
        Me.btnQuatro.UseVisualStyleBackColor = True
        '
        'pnlMensagem
        '
        Me.pnlMensagem.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMensagem.Controls.Add(Me.picIcone)
        Me.pnlMensagem.Controls.Add(Me.lblMensagem)
        Me.pnlMensagem.Location = New System.Drawing.Point(0, 0)
        Me.pnlMensagem.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMensagem.Name = "pnlMensagem"
        Me.pnlMensagem.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.pnlMensagem.Size = New System.Drawing.Size(412, 67)
        Me.pnlMensagem.TabIndex = 0
        '
        'picIcone
        '
        Me.picIcone.InitialImage = Nothing
        Me.picIcone.Location = New System.Drawing.Point(22, 23)
        Me.picIcone.Name = "picIcone"
        Me.picIcone.Size = New System.Drawing.Size(38, 38)
        Me.picIcone.TabIndex = 2
        Me.picIcone.TabStop = False
        '
        'lblMensagem
        '
        Me.lblMensagem.AutoSize = True
        Me.lblMensagem.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMensagem.Location = New System.Drawing.Point(62, 34)
        Me.lblMensagem.MaximumSize = New System.Drawing.Size(385, 0)
        Me.lblMensagem.Name = "lblMensagem"
        Me.lblMensagem.Size = New System.Drawing.Size(78, 15)
        Me.lblMensagem.TabIndex = 0
        Me.lblMensagem.Text = "MENSAGEM"
        Me.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'timerFecharFormulario
        '
        Me.timerFecharFormulario.Interval = 5000
        '
        'imlIcones
        '
        Me.imlIcones.ImageStream = CType(resources.GetObject("imlIcones.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcones.TransparentColor = System.Drawing.Color.Transparent
        Me.imlIcones.Images.SetKeyName(0, "Alerta.PNG")
        Me.imlIcones.Images.SetKeyName(1, "Informacao.PNG")
        Me.imlIcones.Images.SetKeyName(2, "Interrogacao.PNG")
        '
        'frmMensagem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(412, 117)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMensagem"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlBotoes.ResumeLayout(False)
        Me.pnlBotaoUm.ResumeLayout(False)
        Me.pnlBotaoDois.ResumeLayout(False)
        Me.pnlBotaoTres.ResumeLayout(False)
        Me.pnlBotaoQuatro.ResumeLayout(False)
        Me.pnlMensagem.ResumeLayout(False)
        Me.pnlMensagem.PerformLayout()
        CType(Me.picIcone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents btnTres As Button
    Private WithEvents btnUm As Button
    Private WithEvents btnDois As Button
    Private WithEvents btnQuatro As Button
    Private WithEvents timerFecharFormulario As Timer
    Private WithEvents pnlBotoes As Panel
    Private WithEvents pnlBotaoTres As Panel
    Private WithEvents pnlBotaoUm As Panel
    Private WithEvents pnlBotaoDois As Panel
    Private WithEvents pnlBotaoQuatro As Panel
    Private WithEvents pnlPrincipal As Panel
    Private WithEvents lblMensagem As Label
    Private WithEvents pnlMensagem As Panel
    Friend WithEvents imlIcones As ImageList
    Friend WithEvents picIcone As PictureBox
End Class
