<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Programa_Aliquotas_ICMS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Programa_Aliquotas_ICMS))
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_PrAliquota = New System.Windows.Forms.TextBox()
        Me.X_ICMS = New System.Windows.Forms.RadioButton()
        Me.X_ISS = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(222, 92)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(103, 23)
        Me.btn_Confirmar.TabIndex = 1
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(331, 92)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(94, 23)
        Me.btn_Cancelar.TabIndex = 2
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(23, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 37)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "% ALÍQUOTA:"
        '
        'txt_PrAliquota
        '
        Me.txt_PrAliquota.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_PrAliquota.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_PrAliquota.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrAliquota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_PrAliquota.Location = New System.Drawing.Point(222, 12)
        Me.txt_PrAliquota.MaxLength = 4
        Me.txt_PrAliquota.Name = "txt_PrAliquota"
        Me.txt_PrAliquota.Size = New System.Drawing.Size(203, 44)
        Me.txt_PrAliquota.TabIndex = 0
        Me.txt_PrAliquota.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'X_ICMS
        '
        Me.X_ICMS.AutoSize = True
        Me.X_ICMS.BackColor = System.Drawing.Color.Transparent
        Me.X_ICMS.Checked = True
        Me.X_ICMS.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_ICMS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_ICMS.Location = New System.Drawing.Point(27, 69)
        Me.X_ICMS.Name = "X_ICMS"
        Me.X_ICMS.Size = New System.Drawing.Size(64, 23)
        Me.X_ICMS.TabIndex = 3
        Me.X_ICMS.TabStop = True
        Me.X_ICMS.Text = "ICMS"
        Me.X_ICMS.UseVisualStyleBackColor = False
        '
        'X_ISS
        '
        Me.X_ISS.AutoSize = True
        Me.X_ISS.BackColor = System.Drawing.Color.Transparent
        Me.X_ISS.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_ISS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_ISS.Location = New System.Drawing.Point(27, 98)
        Me.X_ISS.Name = "X_ISS"
        Me.X_ISS.Size = New System.Drawing.Size(50, 23)
        Me.X_ISS.TabIndex = 4
        Me.X_ISS.Text = "ISS"
        Me.X_ISS.UseVisualStyleBackColor = False
        '
        'frm_Programa_Aliquotas_ICMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(433, 127)
        Me.Controls.Add(Me.X_ISS)
        Me.Controls.Add(Me.X_ICMS)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_PrAliquota)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Programa_Aliquotas_ICMS"
        Me.Text = "PROGRAMAR ALÍQUOTA DE IMPOSTO"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txt_PrAliquota As TextBox
    Friend WithEvents X_ICMS As RadioButton
    Friend WithEvents X_ISS As RadioButton
End Class
