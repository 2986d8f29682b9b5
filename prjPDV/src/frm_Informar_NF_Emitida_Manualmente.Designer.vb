<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Informar_NF_Emitida_Manualmente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Informar_NF_Emitida_Manualmente))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.txt_NroNota = New System.Windows.Forms.TextBox()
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
        Me.lbl_Valor.Size = New System.Drawing.Size(218, 30)
        Me.lbl_Valor.TabIndex = 37
        Me.lbl_Valor.Text = "NÚMERO DA NOTA :"
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(229, 69)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 23)
        Me.btn_Confirmar.TabIndex = 1
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(332, 69)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 2
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'txt_NroNota
        '
        Me.txt_NroNota.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NroNota.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NroNota.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NroNota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NroNota.Location = New System.Drawing.Point(229, 17)
        Me.txt_NroNota.MaxLength = 9
        Me.txt_NroNota.Name = "txt_NroNota"
        Me.txt_NroNota.Size = New System.Drawing.Size(194, 39)
        Me.txt_NroNota.TabIndex = 0
        Me.txt_NroNota.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frm_Informar_NF_Emitida_Manualmente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(428, 95)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Controls.Add(Me.txt_NroNota)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Informar_NF_Emitida_Manualmente"
        Me.Text = "Informar NF Emitida Manualmente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Valor As Label
    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents txt_NroNota As TextBox
End Class
