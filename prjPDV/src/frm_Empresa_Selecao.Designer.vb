<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Empresa_Selecao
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
        Me.lbl_Titulo_Empresa = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.lbl_Titulo_Filial = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_Titulo_Empresa
        '
        Me.lbl_Titulo_Empresa.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Titulo_Empresa.Name = "lbl_Titulo_Empresa"
        Me.lbl_Titulo_Empresa.Size = New System.Drawing.Size(80, 24)
        Me.lbl_Titulo_Empresa.TabIndex = 0
        Me.lbl_Titulo_Empresa.Text = "Empresa:"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Location = New System.Drawing.Point(98, 12)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(80, 24)
        Me.txt_Empresa.TabIndex = 1
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Location = New System.Drawing.Point(184, 12)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(30, 24)
        Me.btn_Empresa.TabIndex = 2
        Me.btn_Empresa.Text = "..."
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.Location = New System.Drawing.Point(220, 12)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Empresa.TabIndex = 3
        '
        'lbl_Titulo_Filial
        '
        Me.lbl_Titulo_Filial.Location = New System.Drawing.Point(12, 44)
        Me.lbl_Titulo_Filial.Name = "lbl_Titulo_Filial"
        Me.lbl_Titulo_Filial.Size = New System.Drawing.Size(80, 24)
        Me.lbl_Titulo_Filial.TabIndex = 4
        Me.lbl_Titulo_Filial.Text = "Filial:"
        '
        'txt_Filial
        '
        Me.txt_Filial.Location = New System.Drawing.Point(98, 44)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(80, 24)
        Me.txt_Filial.TabIndex = 5
        '
        'btn_Filial
        '
        Me.btn_Filial.Location = New System.Drawing.Point(184, 44)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(30, 24)
        Me.btn_Filial.TabIndex = 6
        Me.btn_Filial.Text = "..."
        '
        'lbl_Filial
        '
        Me.lbl_Filial.Location = New System.Drawing.Point(220, 44)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Filial.TabIndex = 7
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(12, 76)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Confirmar.TabIndex = 8
        Me.btn_Confirmar.Text = "Confirmar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 76)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 9
        Me.btn_Sair.Text = "Sair"
        '
        'frm_Empresa_Selecao
        '
        Me.ClientSize = New System.Drawing.Size(560, 112)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Filial)
        Me.Controls.Add(Me.btn_Filial)
        Me.Controls.Add(Me.txt_Filial)
        Me.Controls.Add(Me.lbl_Titulo_Filial)
        Me.Controls.Add(Me.lbl_Empresa)
        Me.Controls.Add(Me.btn_Empresa)
        Me.Controls.Add(Me.txt_Empresa)
        Me.Controls.Add(Me.lbl_Titulo_Empresa)
        Me.KeyPreview = True
        Me.Name = "frm_Empresa_Selecao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleção de Empresa e Filial"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Titulo_Empresa As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents lbl_Titulo_Filial As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
