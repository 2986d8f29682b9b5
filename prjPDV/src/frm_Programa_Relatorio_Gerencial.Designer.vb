<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Programa_Relatorio_Gerencial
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Programa_Relatorio_Gerencial))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.txt_Numero_Relatorio = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Nome_Relatorio = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.AutoSize = True
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Valor.Location = New System.Drawing.Point(20, 20)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(298, 37)
        Me.lbl_Valor.TabIndex = 37
        Me.lbl_Valor.Text = "NÚMERO RELATÓRIO:"
        '
        'txt_Numero_Relatorio
        '
        Me.txt_Numero_Relatorio.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Numero_Relatorio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Numero_Relatorio.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Numero_Relatorio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Numero_Relatorio.Location = New System.Drawing.Point(321, 17)
        Me.txt_Numero_Relatorio.Name = "txt_Numero_Relatorio"
        Me.txt_Numero_Relatorio.Size = New System.Drawing.Size(231, 47)
        Me.txt_Numero_Relatorio.TabIndex = 0
        Me.txt_Numero_Relatorio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(533, 116)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(105, 23)
        Me.btn_Confirmar.TabIndex = 2
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(659, 116)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(92, 23)
        Me.btn_Cancelar.TabIndex = 3
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(307, 37)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "NOME DO RELATÓRIO:"
        '
        'txt_Nome_Relatorio
        '
        Me.txt_Nome_Relatorio.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Nome_Relatorio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Nome_Relatorio.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nome_Relatorio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Nome_Relatorio.Location = New System.Drawing.Point(321, 65)
        Me.txt_Nome_Relatorio.MaxLength = 15
        Me.txt_Nome_Relatorio.Name = "txt_Nome_Relatorio"
        Me.txt_Nome_Relatorio.Size = New System.Drawing.Size(430, 47)
        Me.txt_Nome_Relatorio.TabIndex = 1
        Me.txt_Nome_Relatorio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frm_Programa_Relatorio_Gerencial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(755, 151)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_Nome_Relatorio)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Controls.Add(Me.txt_Numero_Relatorio)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Programa_Relatorio_Gerencial"
        Me.Text = "PROGRAMAR RELATÓRIO GERENCIAL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Valor As System.Windows.Forms.Label
    Friend WithEvents txt_Numero_Relatorio As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txt_Nome_Relatorio As TextBox
End Class
