<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NFCe_Transmitir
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Titulo_Frete = New System.Windows.Forms.Label()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.lbl_Info = New System.Windows.Forms.Label()
        Me.btn_Transmitir = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_Titulo_Frete
        '
        Me.lbl_Titulo_Frete.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Titulo_Frete.Name = "lbl_Titulo_Frete"
        Me.lbl_Titulo_Frete.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Titulo_Frete.TabIndex = 0
        Me.lbl_Titulo_Frete.Text = "Frete:"
        '
        'txt_Frete
        '
        Me.txt_Frete.Location = New System.Drawing.Point(78, 12)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 24)
        Me.txt_Frete.TabIndex = 1
        '
        'btn_Frete
        '
        Me.btn_Frete.Location = New System.Drawing.Point(144, 12)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(30, 24)
        Me.btn_Frete.TabIndex = 2
        Me.btn_Frete.Text = "..."
        '
        'lbl_Frete
        '
        Me.lbl_Frete.Location = New System.Drawing.Point(180, 12)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Frete.TabIndex = 3
        '
        'lbl_Info
        '
        Me.lbl_Info.Location = New System.Drawing.Point(12, 44)
        Me.lbl_Info.Name = "lbl_Info"
        Me.lbl_Info.Size = New System.Drawing.Size(460, 24)
        Me.lbl_Info.TabIndex = 4
        '
        'btn_Transmitir
        '
        Me.btn_Transmitir.Location = New System.Drawing.Point(12, 76)
        Me.btn_Transmitir.Name = "btn_Transmitir"
        Me.btn_Transmitir.Size = New System.Drawing.Size(100, 24)
        Me.btn_Transmitir.TabIndex = 5
        Me.btn_Transmitir.Text = "Transmitir"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 76)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 6
        Me.btn_Sair.Text = "Sair"
        '
        'frm_NFCe_Transmitir
        '
        Me.ClientSize = New System.Drawing.Size(560, 112)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Transmitir)
        Me.Controls.Add(Me.lbl_Info)
        Me.Controls.Add(Me.lbl_Frete)
        Me.Controls.Add(Me.btn_Frete)
        Me.Controls.Add(Me.txt_Frete)
        Me.Controls.Add(Me.lbl_Titulo_Frete)
        Me.KeyPreview = True
        Me.Name = "frm_NFCe_Transmitir"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transmitir NFC-e"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Titulo_Frete As System.Windows.Forms.Label
    Friend WithEvents txt_Frete As System.Windows.Forms.TextBox
    Friend WithEvents btn_Frete As System.Windows.Forms.Button
    Friend WithEvents lbl_Frete As System.Windows.Forms.Label
    Friend WithEvents lbl_Info As System.Windows.Forms.Label
    Friend WithEvents btn_Transmitir As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
