<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Descontos
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Descontos))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.txt_Desconto = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.X_DescPercentual = New System.Windows.Forms.RadioButton()
        Me.X_DescValor = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.AutoSize = True
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Valor.Location = New System.Drawing.Point(8, 21)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(310, 37)
        Me.lbl_Valor.TabIndex = 37
        Me.lbl_Valor.Text = "VALOR DO DESCONTO:"
        '
        'txt_Desconto
        '
        Me.txt_Desconto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Desconto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Desconto.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Desconto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Desconto.Location = New System.Drawing.Point(320, 17)
        Me.txt_Desconto.MaxLength = 9
        Me.txt_Desconto.Name = "txt_Desconto"
        Me.txt_Desconto.Size = New System.Drawing.Size(194, 47)
        Me.txt_Desconto.TabIndex = 0
        Me.txt_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(320, 69)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 23)
        Me.btn_Confirmar.TabIndex = 1
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(423, 69)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 2
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'X_DescPercentual
        '
        Me.X_DescPercentual.AutoSize = True
        Me.X_DescPercentual.BackColor = System.Drawing.Color.Transparent
        Me.X_DescPercentual.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_DescPercentual.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_DescPercentual.Location = New System.Drawing.Point(128, 69)
        Me.X_DescPercentual.Name = "X_DescPercentual"
        Me.X_DescPercentual.Size = New System.Drawing.Size(152, 27)
        Me.X_DescPercentual.TabIndex = 5
        Me.X_DescPercentual.Text = "PERCENTUAL %"
        Me.X_DescPercentual.UseVisualStyleBackColor = False
        '
        'X_DescValor
        '
        Me.X_DescValor.AutoSize = True
        Me.X_DescValor.BackColor = System.Drawing.Color.Transparent
        Me.X_DescValor.Checked = True
        Me.X_DescValor.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_DescValor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_DescValor.Location = New System.Drawing.Point(13, 69)
        Me.X_DescValor.Name = "X_DescValor"
        Me.X_DescValor.Size = New System.Drawing.Size(108, 27)
        Me.X_DescValor.TabIndex = 4
        Me.X_DescValor.TabStop = True
        Me.X_DescValor.Text = "VALOR R$"
        Me.X_DescValor.UseVisualStyleBackColor = False
        '
        'frm_Descontos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(517, 108)
        Me.Controls.Add(Me.X_DescValor)
        Me.Controls.Add(Me.X_DescPercentual)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Controls.Add(Me.txt_Desconto)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Descontos"
        Me.Text = "DESCONTOS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Valor As Label
    Friend WithEvents txt_Desconto As TextBox
    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents X_DescPercentual As RadioButton
    Friend WithEvents X_DescValor As RadioButton
End Class
