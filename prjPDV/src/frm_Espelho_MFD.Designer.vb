<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Espelho_MFD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Espelho_MFD))
        Me.lab_Inicial = New System.Windows.Forms.Label()
        Me.txt_Inicial = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lab_Final = New System.Windows.Forms.Label()
        Me.txt_Final = New System.Windows.Forms.TextBox()
        Me.X_Cupom = New System.Windows.Forms.RadioButton()
        Me.X_Data = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lab_Inicial
        '
        Me.lab_Inicial.BackColor = System.Drawing.Color.Transparent
        Me.lab_Inicial.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Inicial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Inicial.Location = New System.Drawing.Point(-6, 97)
        Me.lab_Inicial.Name = "lab_Inicial"
        Me.lab_Inicial.Size = New System.Drawing.Size(230, 41)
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
        Me.txt_Inicial.Location = New System.Drawing.Point(230, 93)
        Me.txt_Inicial.Name = "txt_Inicial"
        Me.txt_Inicial.Size = New System.Drawing.Size(192, 39)
        Me.txt_Inicial.TabIndex = 1
        Me.txt_Inicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(230, 205)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 23)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(331, 205)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 4
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'lab_Final
        '
        Me.lab_Final.BackColor = System.Drawing.Color.Transparent
        Me.lab_Final.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Final.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Final.Location = New System.Drawing.Point(22, 151)
        Me.lab_Final.Name = "lab_Final"
        Me.lab_Final.Size = New System.Drawing.Size(202, 30)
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
        Me.txt_Final.Location = New System.Drawing.Point(230, 142)
        Me.txt_Final.Name = "txt_Final"
        Me.txt_Final.Size = New System.Drawing.Size(192, 39)
        Me.txt_Final.TabIndex = 2
        Me.txt_Final.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'X_Cupom
        '
        Me.X_Cupom.AutoSize = True
        Me.X_Cupom.BackColor = System.Drawing.Color.Transparent
        Me.X_Cupom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Cupom.Location = New System.Drawing.Point(26, 56)
        Me.X_Cupom.Name = "X_Cupom"
        Me.X_Cupom.Size = New System.Drawing.Size(48, 17)
        Me.X_Cupom.TabIndex = 1
        Me.X_Cupom.Text = "COO"
        Me.X_Cupom.UseVisualStyleBackColor = False
        '
        'X_Data
        '
        Me.X_Data.AutoSize = True
        Me.X_Data.BackColor = System.Drawing.Color.Transparent
        Me.X_Data.Checked = True
        Me.X_Data.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Data.Location = New System.Drawing.Point(26, 21)
        Me.X_Data.Name = "X_Data"
        Me.X_Data.Size = New System.Drawing.Size(53, 17)
        Me.X_Data.TabIndex = 0
        Me.X_Data.TabStop = True
        Me.X_Data.Text = "DATA"
        Me.X_Data.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.X_Data)
        Me.GroupBox1.Controls.Add(Me.X_Cupom)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(21, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(401, 79)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " FILTROS"
        '
        'frm_Espelho_MFD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(430, 233)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lab_Final)
        Me.Controls.Add(Me.txt_Final)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lab_Inicial)
        Me.Controls.Add(Me.txt_Inicial)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Espelho_MFD"
        Me.Text = "ESPELHO DA MEMÓRIA FISCAL - MFD"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lab_Inicial As System.Windows.Forms.Label
    Friend WithEvents txt_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lab_Final As System.Windows.Forms.Label
    Friend WithEvents txt_Final As System.Windows.Forms.TextBox
    Friend WithEvents X_Cupom As System.Windows.Forms.RadioButton
    Friend WithEvents X_Data As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
