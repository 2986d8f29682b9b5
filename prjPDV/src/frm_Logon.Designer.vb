<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Logon
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Logon))
        Me.cmb_Conexao = New System.Windows.Forms.ComboBox()
        Me.txt_Usuario = New System.Windows.Forms.TextBox()
        Me.txt_Senha = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.img_Login = New System.Windows.Forms.PictureBox()
        Me.cmd_Sair = New System.Windows.Forms.Button()
        Me.cmd_Conectar = New System.Windows.Forms.Button()
        Me.lbl_Versao_PAF_ECF = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lbl_Versao = New System.Windows.Forms.Label()
        CType(Me.img_Login, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmb_Conexao
        '
        Me.cmb_Conexao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Conexao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Conexao.FormattingEnabled = True
        Me.cmb_Conexao.Location = New System.Drawing.Point(218, 92)
        Me.cmb_Conexao.Name = "cmb_Conexao"
        Me.cmb_Conexao.Size = New System.Drawing.Size(169, 25)
        Me.cmb_Conexao.TabIndex = 0
        '
        'txt_Usuario
        '
        Me.txt_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Usuario.Location = New System.Drawing.Point(218, 140)
        Me.txt_Usuario.Name = "txt_Usuario"
        Me.txt_Usuario.Size = New System.Drawing.Size(169, 24)
        Me.txt_Usuario.TabIndex = 1
        '
        'txt_Senha
        '
        Me.txt_Senha.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Senha.Location = New System.Drawing.Point(218, 187)
        Me.txt_Senha.Name = "txt_Senha"
        Me.txt_Senha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(35)
        Me.txt_Senha.Size = New System.Drawing.Size(169, 24)
        Me.txt_Senha.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(218, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Cone&xão"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(218, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "&Usuário"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(218, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "&Senha"
        '
        'img_Login
        '
        Me.img_Login.BackColor = System.Drawing.Color.Transparent
        Me.img_Login.Image = CType(resources.GetObject("img_Login.Image"), System.Drawing.Image)
        Me.img_Login.Location = New System.Drawing.Point(39, 12)
        Me.img_Login.Name = "img_Login"
        Me.img_Login.Size = New System.Drawing.Size(74, 63)
        Me.img_Login.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.img_Login.TabIndex = 8
        Me.img_Login.TabStop = False
        '
        'cmd_Sair
        '
        Me.cmd_Sair.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Sair.Location = New System.Drawing.Point(312, 222)
        Me.cmd_Sair.Name = "cmd_Sair"
        Me.cmd_Sair.Size = New System.Drawing.Size(75, 23)
        Me.cmd_Sair.TabIndex = 4
        Me.cmd_Sair.Text = "Sai&r"
        Me.cmd_Sair.UseVisualStyleBackColor = True
        '
        'cmd_Conectar
        '
        Me.cmd_Conectar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Conectar.Location = New System.Drawing.Point(218, 222)
        Me.cmd_Conectar.Name = "cmd_Conectar"
        Me.cmd_Conectar.Size = New System.Drawing.Size(88, 23)
        Me.cmd_Conectar.TabIndex = 3
        Me.cmd_Conectar.Text = "&Conectar"
        Me.cmd_Conectar.UseVisualStyleBackColor = True
        '
        'lbl_Versao_PAF_ECF
        '
        Me.lbl_Versao_PAF_ECF.AutoSize = True
        Me.lbl_Versao_PAF_ECF.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Versao_PAF_ECF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Versao_PAF_ECF.Location = New System.Drawing.Point(12, 249)
        Me.lbl_Versao_PAF_ECF.Name = "lbl_Versao_PAF_ECF"
        Me.lbl_Versao_PAF_ECF.Size = New System.Drawing.Size(98, 17)
        Me.lbl_Versao_PAF_ECF.TabIndex = 9
        Me.lbl_Versao_PAF_ECF.Text = "VERSAO PAF"
        Me.lbl_Versao_PAF_ECF.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 180)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(167, 17)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "SISTEMA BLOQUEADO"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(130, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(310, 29)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "TALNETIX"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(39, 99)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 14
        Me.PictureBox1.TabStop = False
        '
        'lbl_Versao
        '
        Me.lbl_Versao.AutoSize = True
        Me.lbl_Versao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Versao.Location = New System.Drawing.Point(12, 229)
        Me.lbl_Versao.Name = "lbl_Versao"
        Me.lbl_Versao.Size = New System.Drawing.Size(67, 17)
        Me.lbl_Versao.TabIndex = 15
        Me.lbl_Versao.Text = "VERSAO"
        Me.lbl_Versao.Visible = False
        '
        'frm_Logon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(438, 282)
        Me.Controls.Add(Me.lbl_Versao)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbl_Versao_PAF_ECF)
        Me.Controls.Add(Me.cmd_Sair)
        Me.Controls.Add(Me.cmd_Conectar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_Senha)
        Me.Controls.Add(Me.txt_Usuario)
        Me.Controls.Add(Me.cmb_Conexao)
        Me.Controls.Add(Me.img_Login)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_Logon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logon do Usuário"
        CType(Me.img_Login, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmb_Conexao As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Usuario As System.Windows.Forms.TextBox
    Friend WithEvents txt_Senha As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents img_Login As System.Windows.Forms.PictureBox
    Friend WithEvents cmd_Sair As System.Windows.Forms.Button
    Friend WithEvents cmd_Conectar As System.Windows.Forms.Button
    Friend WithEvents lbl_Versao_PAF_ECF As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Versao As System.Windows.Forms.Label
End Class
