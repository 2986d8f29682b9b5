<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Mesclar_Dav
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
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Location = New System.Drawing.Point(12, 12)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(80, 24)
        Me.txt_Entidade.TabIndex = 0
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.Location = New System.Drawing.Point(98, 12)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(320, 24)
        Me.lbl_Entidade.TabIndex = 1
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Location = New System.Drawing.Point(12, 44)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(80, 24)
        Me.txt_Vendedor.TabIndex = 2
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.Location = New System.Drawing.Point(98, 44)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(320, 24)
        Me.lbl_Vendedor.TabIndex = 3
        '
        'frm_Mesclar_Dav
        '
        Me.ClientSize = New System.Drawing.Size(560, 80)
        Me.Controls.Add(Me.lbl_Vendedor)
        Me.Controls.Add(Me.txt_Vendedor)
        Me.Controls.Add(Me.lbl_Entidade)
        Me.Controls.Add(Me.txt_Entidade)
        Me.KeyPreview = True
        Me.Name = "frm_Mesclar_Dav"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mesclar DAV"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
End Class
