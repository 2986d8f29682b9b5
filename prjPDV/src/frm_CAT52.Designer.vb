<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_CAT52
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CAT52))
        Me.lab_Inicial = New System.Windows.Forms.Label()
        Me.txt_Inicial = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lab_Final = New System.Windows.Forms.Label()
        Me.txt_Final = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lab_Inicial
        '
        Me.lab_Inicial.BackColor = System.Drawing.Color.Transparent
        Me.lab_Inicial.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Inicial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Inicial.Location = New System.Drawing.Point(9, 15)
        Me.lab_Inicial.Name = "lab_Inicial"
        Me.lab_Inicial.Size = New System.Drawing.Size(197, 40)
        Me.lab_Inicial.TabIndex = 37
        Me.lab_Inicial.Text = "DATA INICIAL"
        Me.lab_Inicial.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Inicial
        '
        Me.txt_Inicial.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Inicial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Inicial.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Inicial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Inicial.Location = New System.Drawing.Point(212, 16)
        Me.txt_Inicial.Name = "txt_Inicial"
        Me.txt_Inicial.Size = New System.Drawing.Size(200, 39)
        Me.txt_Inicial.TabIndex = 0
        Me.txt_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(212, 118)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 23)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(322, 118)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(90, 23)
        Me.btn_Cancelar.TabIndex = 4
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'lab_Final
        '
        Me.lab_Final.BackColor = System.Drawing.Color.Transparent
        Me.lab_Final.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Final.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Final.Location = New System.Drawing.Point(12, 67)
        Me.lab_Final.Name = "lab_Final"
        Me.lab_Final.Size = New System.Drawing.Size(194, 35)
        Me.lab_Final.TabIndex = 39
        Me.lab_Final.Text = "DATA FINAL"
        Me.lab_Final.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Final
        '
        Me.txt_Final.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Final.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Final.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Final.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Final.Location = New System.Drawing.Point(212, 65)
        Me.txt_Final.Name = "txt_Final"
        Me.txt_Final.Size = New System.Drawing.Size(200, 39)
        Me.txt_Final.TabIndex = 1
        Me.txt_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frm_CAT52
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(419, 152)
        Me.Controls.Add(Me.lab_Final)
        Me.Controls.Add(Me.txt_Final)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lab_Inicial)
        Me.Controls.Add(Me.txt_Inicial)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_CAT52"
        Me.Text = "GERAR ARQUIVO DA NOTA FISCAL PAULISTA CAT52"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lab_Inicial As System.Windows.Forms.Label
    Friend WithEvents txt_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lab_Final As System.Windows.Forms.Label
    Friend WithEvents txt_Final As System.Windows.Forms.TextBox
End Class
