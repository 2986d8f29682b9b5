<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Busca_Dados_SEFAZ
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
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Busca_Dados_SEFAZ))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Voltar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Avancar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.btn_Importar_Dados = New System.Windows.Forms.ToolStripButton()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_UF = New System.Windows.Forms.ComboBox()
        Me.pb_Refresh = New System.Windows.Forms.PictureBox()
        Me.btn_Gerar_Nova_Imagem = New System.Windows.Forms.LinkLabel()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lab_Captcha = New System.Windows.Forms.Label()
        Me.navegador = New System.Windows.Forms.WebBrowser()
        Me.txt_CNPJ = New System.Windows.Forms.TextBox()
        Me.pb_Captcha = New System.Windows.Forms.PictureBox()
        Me.txt_Captcha = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.bar_Menu.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        CType(Me.pb_Refresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb_Captcha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Voltar, Me.btn_Avancar, Me.ToolStripSeparator1, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.btn_Importar_Dados})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(480, 25)
        Me.bar_Menu.TabIndex = 3
        Me.bar_Menu.Visible = False
        '
        'btn_Voltar
        '
        Me.btn_Voltar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Voltar.Image = CType(resources.GetObject("btn_Voltar.Image"), System.Drawing.Image)
        Me.btn_Voltar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Voltar.Name = "btn_Voltar"
        Me.btn_Voltar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Voltar.Text = "ToolStripButton1"
        '
        'btn_Avancar
        '
        Me.btn_Avancar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Avancar.Image = CType(resources.GetObject("btn_Avancar.Image"), System.Drawing.Image)
        Me.btn_Avancar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Avancar.Name = "btn_Avancar"
        Me.btn_Avancar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Avancar.Text = "ToolStripButton2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Importar_Dados
        '
        Me.btn_Importar_Dados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Dados.Image = CType(resources.GetObject("btn_Importar_Dados.Image"), System.Drawing.Image)
        Me.btn_Importar_Dados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Dados.Name = "btn_Importar_Dados"
        Me.btn_Importar_Dados.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Dados.Text = "Importar Dados"
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.Label3)
        Me.pnl_Principal.Controls.Add(Me.cmb_UF)
        Me.pnl_Principal.Controls.Add(Me.pb_Refresh)
        Me.pnl_Principal.Controls.Add(Me.btn_Gerar_Nova_Imagem)
        Me.pnl_Principal.Controls.Add(Me.btn_Cancelar)
        Me.pnl_Principal.Controls.Add(Me.Label2)
        Me.pnl_Principal.Controls.Add(Me.lab_Captcha)
        Me.pnl_Principal.Controls.Add(Me.navegador)
        Me.pnl_Principal.Controls.Add(Me.txt_CNPJ)
        Me.pnl_Principal.Controls.Add(Me.pb_Captcha)
        Me.pnl_Principal.Controls.Add(Me.txt_Captcha)
        Me.pnl_Principal.Controls.Add(Me.btn_Confirmar)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(370, 259)
        Me.pnl_Principal.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(232, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "UF/Estado"
        '
        'cmb_UF
        '
        Me.cmb_UF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_UF.Font = New System.Drawing.Font("Tahoma", 12.25!, System.Drawing.FontStyle.Bold)
        Me.cmb_UF.FormattingEnabled = True
        Me.cmb_UF.Items.AddRange(New Object() {"SC", "RS", "PR"})
        Me.cmb_UF.Location = New System.Drawing.Point(303, 8)
        Me.cmb_UF.Name = "cmb_UF"
        Me.cmb_UF.Size = New System.Drawing.Size(56, 27)
        Me.cmb_UF.TabIndex = 14
        Me.cmb_UF.TabStop = False
        '
        'pb_Refresh
        '
        Me.pb_Refresh.BackColor = System.Drawing.Color.Transparent
        Me.pb_Refresh.Image = CType(resources.GetObject("pb_Refresh.Image"), System.Drawing.Image)
        Me.pb_Refresh.Location = New System.Drawing.Point(232, 137)
        Me.pb_Refresh.Name = "pb_Refresh"
        Me.pb_Refresh.Size = New System.Drawing.Size(25, 25)
        Me.pb_Refresh.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_Refresh.TabIndex = 13
        Me.pb_Refresh.TabStop = False
        '
        'btn_Gerar_Nova_Imagem
        '
        Me.btn_Gerar_Nova_Imagem.AutoSize = True
        Me.btn_Gerar_Nova_Imagem.Location = New System.Drawing.Point(258, 143)
        Me.btn_Gerar_Nova_Imagem.Name = "btn_Gerar_Nova_Imagem"
        Me.btn_Gerar_Nova_Imagem.Size = New System.Drawing.Size(103, 13)
        Me.btn_Gerar_Nova_Imagem.TabIndex = 12
        Me.btn_Gerar_Nova_Imagem.TabStop = True
        Me.btn_Gerar_Nova_Imagem.Text = "Gerar Nova Imagem"
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(202, 226)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(161, 27)
        Me.btn_Cancelar.TabIndex = 3
        Me.btn_Cancelar.Text = "&Cancelar"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(65, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "CNPJ a ser Consultado"
        '
        'lab_Captcha
        '
        Me.lab_Captcha.AutoSize = True
        Me.lab_Captcha.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Captcha.Location = New System.Drawing.Point(7, 173)
        Me.lab_Captcha.Name = "lab_Captcha"
        Me.lab_Captcha.Size = New System.Drawing.Size(189, 13)
        Me.lab_Captcha.TabIndex = 9
        Me.lab_Captcha.Text = "Digite os Caracteres da Imagem"
        '
        'navegador
        '
        Me.navegador.Location = New System.Drawing.Point(10, 138)
        Me.navegador.MinimumSize = New System.Drawing.Size(20, 20)
        Me.navegador.Name = "navegador"
        Me.navegador.Size = New System.Drawing.Size(112, 29)
        Me.navegador.TabIndex = 8
        Me.navegador.TabStop = False
        Me.navegador.Visible = False
        '
        'txt_CNPJ
        '
        Me.txt_CNPJ.Font = New System.Drawing.Font("Tahoma", 12.25!, System.Drawing.FontStyle.Bold)
        Me.txt_CNPJ.Location = New System.Drawing.Point(202, 196)
        Me.txt_CNPJ.Name = "txt_CNPJ"
        Me.txt_CNPJ.Size = New System.Drawing.Size(161, 27)
        Me.txt_CNPJ.TabIndex = 1
        Me.txt_CNPJ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pb_Captcha
        '
        Me.pb_Captcha.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pb_Captcha.Location = New System.Drawing.Point(10, 39)
        Me.pb_Captcha.Name = "pb_Captcha"
        Me.pb_Captcha.Size = New System.Drawing.Size(351, 93)
        Me.pb_Captcha.TabIndex = 2
        Me.pb_Captcha.TabStop = False
        '
        'txt_Captcha
        '
        Me.txt_Captcha.Font = New System.Drawing.Font("Tahoma", 12.25!, System.Drawing.FontStyle.Bold)
        Me.txt_Captcha.Location = New System.Drawing.Point(202, 166)
        Me.txt_Captcha.Name = "txt_Captcha"
        Me.txt_Captcha.Size = New System.Drawing.Size(161, 27)
        Me.txt_Captcha.TabIndex = 0
        Me.txt_Captcha.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(35, 226)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(161, 27)
        Me.btn_Confirmar.TabIndex = 2
        Me.btn_Confirmar.Text = "&Importar"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'frm_Busca_Dados_SEFAZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 259)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Busca_Dados_SEFAZ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "7"
        Me.Text = "Importar Dados - SEFAZ"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        CType(Me.pb_Refresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb_Captcha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Informacao As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Voltar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Avancar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Importar_Dados As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents pb_Captcha As System.Windows.Forms.PictureBox
    Friend WithEvents txt_Captcha As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents navegador As System.Windows.Forms.WebBrowser
    Friend WithEvents txt_CNPJ As System.Windows.Forms.TextBox
    Friend WithEvents btn_Gerar_Nova_Imagem As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lab_Captcha As System.Windows.Forms.Label
    Friend WithEvents pb_Refresh As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_UF As System.Windows.Forms.ComboBox
End Class
