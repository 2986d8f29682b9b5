<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Importar_DAV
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
        Me.lbl_Codigo = New System.Windows.Forms.Label()
        Me.txt_Codigo = New System.Windows.Forms.TextBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_Codigo
        '
        Me.lbl_Codigo.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Codigo.Name = "lbl_Codigo"
        Me.lbl_Codigo.Size = New System.Drawing.Size(100, 24)
        Me.lbl_Codigo.TabIndex = 0
        Me.lbl_Codigo.Text = "Código do DAV:"
        '
        'txt_Codigo
        '
        Me.txt_Codigo.Location = New System.Drawing.Point(118, 12)
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Size = New System.Drawing.Size(120, 24)
        Me.txt_Codigo.TabIndex = 1
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(244, 12)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(30, 24)
        Me.btn_Pesquisar.TabIndex = 2
        Me.btn_Pesquisar.Text = "..."
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(12, 44)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "Confirmar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 44)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 4
        Me.btn_Sair.Text = "Sair"
        '
        'frm_Importar_DAV
        '
        Me.ClientSize = New System.Drawing.Size(560, 80)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_Codigo)
        Me.Controls.Add(Me.lbl_Codigo)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_DAV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar DAV"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Codigo As System.Windows.Forms.Label
    Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
