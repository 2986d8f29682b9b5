<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_TEF_Dedicado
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
        Me.lbl_Informacoes_Operador = New System.Windows.Forms.Label()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.btn_Nao = New System.Windows.Forms.Button()
        Me.btn_Sim = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_Informacoes_Cliente = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Informacao = New System.Windows.Forms.Label()
        Me.pnl_Rodape.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Informacoes_Operador
        '
        Me.lbl_Informacoes_Operador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Informacoes_Operador.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lbl_Informacoes_Operador.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Informacoes_Operador.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Informacoes_Operador.Location = New System.Drawing.Point(0, 147)
        Me.lbl_Informacoes_Operador.Name = "lbl_Informacoes_Operador"
        Me.lbl_Informacoes_Operador.Size = New System.Drawing.Size(640, 221)
        Me.lbl_Informacoes_Operador.TabIndex = 4
        Me.lbl_Informacoes_Operador.Text = "Informações Operador"
        Me.lbl_Informacoes_Operador.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Rodape.Controls.Add(Me.btn_Ok)
        Me.pnl_Rodape.Controls.Add(Me.btn_Nao)
        Me.pnl_Rodape.Controls.Add(Me.btn_Sim)
        Me.pnl_Rodape.Controls.Add(Me.Label3)
        Me.pnl_Rodape.Controls.Add(Me.lbl_Informacoes_Cliente)
        Me.pnl_Rodape.Controls.Add(Me.Label2)
        Me.pnl_Rodape.Controls.Add(Me.Label1)
        Me.pnl_Rodape.Controls.Add(Me.lbl_Informacao)
        Me.pnl_Rodape.Controls.Add(Me.lbl_Informacoes_Operador)
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(642, 370)
        Me.pnl_Rodape.TabIndex = 12
        '
        'btn_Ok
        '
        Me.btn_Ok.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.btn_Ok.FlatAppearance.BorderColor = System.Drawing.SystemColors.Highlight
        Me.btn_Ok.FlatAppearance.BorderSize = 0
        Me.btn_Ok.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_Ok.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Ok.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btn_Ok.Location = New System.Drawing.Point(285, 338)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_Ok.TabIndex = 20
        Me.btn_Ok.Text = "&OK"
        Me.btn_Ok.UseVisualStyleBackColor = False
        Me.btn_Ok.Visible = False
        '
        'btn_Nao
        '
        Me.btn_Nao.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.btn_Nao.FlatAppearance.BorderColor = System.Drawing.SystemColors.Highlight
        Me.btn_Nao.FlatAppearance.BorderSize = 0
        Me.btn_Nao.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_Nao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Nao.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btn_Nao.Location = New System.Drawing.Point(323, 338)
        Me.btn_Nao.Name = "btn_Nao"
        Me.btn_Nao.Size = New System.Drawing.Size(75, 23)
        Me.btn_Nao.TabIndex = 6
        Me.btn_Nao.Text = "&NÃO"
        Me.btn_Nao.UseVisualStyleBackColor = False
        Me.btn_Nao.Visible = False
        '
        'btn_Sim
        '
        Me.btn_Sim.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.btn_Sim.FlatAppearance.BorderColor = System.Drawing.SystemColors.Highlight
        Me.btn_Sim.FlatAppearance.BorderSize = 0
        Me.btn_Sim.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_Sim.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Sim.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btn_Sim.Location = New System.Drawing.Point(242, 338)
        Me.btn_Sim.Name = "btn_Sim"
        Me.btn_Sim.Size = New System.Drawing.Size(75, 23)
        Me.btn_Sim.TabIndex = 5
        Me.btn_Sim.Text = "&SIM"
        Me.btn_Sim.UseVisualStyleBackColor = False
        Me.btn_Sim.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Window
        Me.Label3.Location = New System.Drawing.Point(0, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(640, 19)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "[ MENSAGEM - CLIENTE ]"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Informacoes_Cliente
        '
        Me.lbl_Informacoes_Cliente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Informacoes_Cliente.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Informacoes_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Informacoes_Cliente.Location = New System.Drawing.Point(0, 38)
        Me.lbl_Informacoes_Cliente.Name = "lbl_Informacoes_Cliente"
        Me.lbl_Informacoes_Cliente.Size = New System.Drawing.Size(640, 90)
        Me.lbl_Informacoes_Cliente.TabIndex = 2
        Me.lbl_Informacoes_Cliente.Text = "Informações Cliente"
        Me.lbl_Informacoes_Cliente.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.Window
        Me.Label2.Location = New System.Drawing.Point(0, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(640, 19)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "[ MENSAGEM - OPERADOR ]"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Location = New System.Drawing.Point(0, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(640, 1)
        Me.Label1.TabIndex = 19
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Informacao
        '
        Me.lbl_Informacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Informacao.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Informacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Informacao.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Informacao.ForeColor = System.Drawing.SystemColors.Window
        Me.lbl_Informacao.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Informacao.Name = "lbl_Informacao"
        Me.lbl_Informacao.Size = New System.Drawing.Size(640, 37)
        Me.lbl_Informacao.TabIndex = 0
        Me.lbl_Informacao.Text = "TEF DEDICADO - MIVORIO EMPRESARIAL"
        Me.lbl_Informacao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm_TEF_Dedicado
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(642, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_TEF_Dedicado"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TEF - MIVORIO EMPRESARIAL"
        Me.pnl_Rodape.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_Informacoes_Operador As Label
    Friend WithEvents pnl_Rodape As Panel
    Friend WithEvents lbl_Informacao As Label
    Friend WithEvents lbl_Informacoes_Cliente As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btn_Nao As Button
    Friend WithEvents btn_Sim As Button
    Friend WithEvents btn_Ok As Button
End Class
