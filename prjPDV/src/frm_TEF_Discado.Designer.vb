<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_TEF_Discado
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
        Me.lbl_Rede = New System.Windows.Forms.Label()
        Me.cmb_Rede = New System.Windows.Forms.ComboBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_Rede
        '
        Me.lbl_Rede.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Rede.Name = "lbl_Rede"
        Me.lbl_Rede.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Rede.TabIndex = 0
        Me.lbl_Rede.Text = "Rede:"
        '
        'cmb_Rede
        '
        Me.cmb_Rede.Location = New System.Drawing.Point(78, 12)
        Me.cmb_Rede.Name = "cmb_Rede"
        Me.cmb_Rede.Size = New System.Drawing.Size(200, 24)
        Me.cmb_Rede.TabIndex = 1
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(12, 44)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Confirmar.TabIndex = 2
        Me.btn_Confirmar.Text = "Confirmar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 44)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 3
        Me.btn_Sair.Text = "Sair"
        '
        'frm_TEF_Discado
        '
        Me.ClientSize = New System.Drawing.Size(560, 80)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.cmb_Rede)
        Me.Controls.Add(Me.lbl_Rede)
        Me.KeyPreview = True
        Me.Name = "frm_TEF_Discado"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TEF Discado - Rede"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Rede As System.Windows.Forms.Label
    Friend WithEvents cmb_Rede As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
