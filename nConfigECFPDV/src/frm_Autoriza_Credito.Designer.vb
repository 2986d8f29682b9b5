<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Autoriza_Credito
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Autoriza_Credito))
        Me.txt_Usuario = New System.Windows.Forms.TextBox()
        Me.txt_Senha = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.img_Login = New System.Windows.Forms.PictureBox()
        Me.cmd_Cancelar = New System.Windows.Forms.Button()
        Me.cmd_Confirmar = New System.Windows.Forms.Button()
        CType(Me.img_Login, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt_Usuario
        '
        Me.txt_Usuario.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Usuario.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Usuario.Enabled = False
        Me.txt_Usuario.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Usuario.Location = New System.Drawing.Point(87, 30)
        Me.txt_Usuario.Name = "txt_Usuario"
        Me.txt_Usuario.Size = New System.Drawing.Size(169, 22)
        Me.txt_Usuario.TabIndex = 1
        '
        'txt_Senha
        '
        Me.txt_Senha.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Senha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Senha.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Senha.Location = New System.Drawing.Point(87, 73)
        Me.txt_Senha.Name = "txt_Senha"
        Me.txt_Senha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(35)
        Me.txt_Senha.Size = New System.Drawing.Size(169, 22)
        Me.txt_Senha.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(87, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "&USUÁRIO"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Location = New System.Drawing.Point(87, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "&SENHA"
        '
        'img_Login
        '
        Me.img_Login.Image = CType(resources.GetObject("img_Login.Image"), System.Drawing.Image)
        Me.img_Login.Location = New System.Drawing.Point(12, 36)
        Me.img_Login.Name = "img_Login"
        Me.img_Login.Size = New System.Drawing.Size(58, 55)
        Me.img_Login.TabIndex = 8
        Me.img_Login.TabStop = False
        '
        'cmd_Cancelar
        '
        Me.cmd_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Cancelar.Location = New System.Drawing.Point(181, 101)
        Me.cmd_Cancelar.Name = "cmd_Cancelar"
        Me.cmd_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.cmd_Cancelar.TabIndex = 4
        Me.cmd_Cancelar.Text = "&FECHAR"
        Me.cmd_Cancelar.UseVisualStyleBackColor = True
        '
        'cmd_Confirmar
        '
        Me.cmd_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Confirmar.Location = New System.Drawing.Point(87, 100)
        Me.cmd_Confirmar.Name = "cmd_Confirmar"
        Me.cmd_Confirmar.Size = New System.Drawing.Size(92, 23)
        Me.cmd_Confirmar.TabIndex = 3
        Me.cmd_Confirmar.Text = "&CONFIRMAR"
        Me.cmd_Confirmar.UseVisualStyleBackColor = True
        '
        'frm_Autoriza_Credito
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 128)
        Me.Controls.Add(Me.cmd_Cancelar)
        Me.Controls.Add(Me.cmd_Confirmar)
        Me.Controls.Add(Me.img_Login)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_Senha)
        Me.Controls.Add(Me.txt_Usuario)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Autoriza_Credito"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AUTORIZAÇÃO"
        CType(Me.img_Login, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_Usuario As System.Windows.Forms.TextBox
    Friend WithEvents txt_Senha As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents img_Login As System.Windows.Forms.PictureBox
    Friend WithEvents cmd_Cancelar As System.Windows.Forms.Button
    Friend WithEvents cmd_Confirmar As System.Windows.Forms.Button
End Class
