<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Conferencias_Produtos_Quantidades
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Conferencias_Produtos_Quantidades))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.sta_Info = New System.Windows.Forms.StatusStrip()
        Me.st_Pesquisa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmd_Calcular = New System.Windows.Forms.Button()
        Me.txt_NrQuantidade = New System.Windows.Forms.TextBox()
        Me.lab_NrQuantidade = New System.Windows.Forms.Label()
        Me.sta_Info.SuspendLayout()
        Me.bar_Menu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 91)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(351, 0)
        Me.Panel2.TabIndex = 17
        '
        'sta_Info
        '
        Me.sta_Info.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Pesquisa})
        Me.sta_Info.Location = New System.Drawing.Point(0, 69)
        Me.sta_Info.Name = "sta_Info"
        Me.sta_Info.Size = New System.Drawing.Size(351, 22)
        Me.sta_Info.TabIndex = 3
        Me.sta_Info.Text = "StatusStrip1"
        '
        'st_Pesquisa
        '
        Me.st_Pesquisa.AutoSize = False
        Me.st_Pesquisa.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.st_Pesquisa.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.st_Pesquisa.Name = "st_Pesquisa"
        Me.st_Pesquisa.Size = New System.Drawing.Size(400, 17)
        Me.st_Pesquisa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator5})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(351, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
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
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'cmd_Calcular
        '
        Me.cmd_Calcular.Location = New System.Drawing.Point(257, 36)
        Me.cmd_Calcular.Name = "cmd_Calcular"
        Me.cmd_Calcular.Size = New System.Drawing.Size(86, 23)
        Me.cmd_Calcular.TabIndex = 2
        Me.cmd_Calcular.Text = "&Ok"
        Me.cmd_Calcular.UseVisualStyleBackColor = True
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(165, 38)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 1
        Me.txt_NrQuantidade.Tag = "tag_nrquantidade"
        Me.txt_NrQuantidade.Text = "0,00"
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_NrQuantidade
        '
        Me.lab_NrQuantidade.AutoSize = True
        Me.lab_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lab_NrQuantidade.Location = New System.Drawing.Point(27, 42)
        Me.lab_NrQuantidade.Name = "lab_NrQuantidade"
        Me.lab_NrQuantidade.Size = New System.Drawing.Size(120, 13)
        Me.lab_NrQuantidade.TabIndex = 246
        Me.lab_NrQuantidade.Tag = "tag_nrquantidade"
        Me.lab_NrQuantidade.Text = "Quantidade Produto"
        '
        'frm_Conferencias_Produtos_Quantidades
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 91)
        Me.Controls.Add(Me.txt_NrQuantidade)
        Me.Controls.Add(Me.lab_NrQuantidade)
        Me.Controls.Add(Me.cmd_Calcular)
        Me.Controls.Add(Me.bar_Menu)
        Me.Controls.Add(Me.sta_Info)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Conferencias_Produtos_Quantidades"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quantidade Conferência"
        Me.sta_Info.ResumeLayout(False)
        Me.sta_Info.PerformLayout()
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents sta_Info As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Pesquisa As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmd_Calcular As System.Windows.Forms.Button
    Friend WithEvents txt_NrQuantidade As System.Windows.Forms.TextBox
    Friend WithEvents lab_NrQuantidade As System.Windows.Forms.Label
End Class
