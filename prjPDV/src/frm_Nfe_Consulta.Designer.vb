<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Nfe_Consulta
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
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.web_Navegador = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(12, 12)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 0
        Me.btn_Sair.Text = "Sair"
        '
        'web_Navegador
        '
        Me.web_Navegador.Location = New System.Drawing.Point(12, 44)
        Me.web_Navegador.Name = "web_Navegador"
        Me.web_Navegador.Size = New System.Drawing.Size(900, 560)
        Me.web_Navegador.TabIndex = 1
        '
        'frm_Nfe_Consulta
        '
        Me.ClientSize = New System.Drawing.Size(924, 616)
        Me.Controls.Add(Me.web_Navegador)
        Me.Controls.Add(Me.btn_Sair)
        Me.KeyPreview = True
        Me.Name = "frm_Nfe_Consulta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consulta"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Sair As System.Windows.Forms.Button
    Friend WithEvents web_Navegador As System.Windows.Forms.WebBrowser
End Class
