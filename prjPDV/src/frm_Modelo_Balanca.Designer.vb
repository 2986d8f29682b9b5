<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Modelo_Balanca
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Modelo_Balanca))
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.X_PCSCALE = New System.Windows.Forms.RadioButton()
        Me.X_TOLEDO = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdbToledoP05 = New System.Windows.Forms.RadioButton()
        Me.X_URANO = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.ForeColor = System.Drawing.Color.Black
        Me.btn_Confirmar.Location = New System.Drawing.Point(381, 191)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(102, 23)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.ForeColor = System.Drawing.Color.Black
        Me.btn_Cancelar.Location = New System.Drawing.Point(487, 191)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(90, 23)
        Me.btn_Cancelar.TabIndex = 4
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'X_PCSCALE
        '
        Me.X_PCSCALE.AutoSize = True
        Me.X_PCSCALE.BackColor = System.Drawing.Color.Transparent
        Me.X_PCSCALE.Checked = True
        Me.X_PCSCALE.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_PCSCALE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_PCSCALE.Location = New System.Drawing.Point(22, 29)
        Me.X_PCSCALE.Name = "X_PCSCALE"
        Me.X_PCSCALE.Size = New System.Drawing.Size(99, 17)
        Me.X_PCSCALE.TabIndex = 0
        Me.X_PCSCALE.TabStop = True
        Me.X_PCSCALE.Text = "PC-SCALE DLL"
        Me.X_PCSCALE.UseVisualStyleBackColor = False
        '
        'X_TOLEDO
        '
        Me.X_TOLEDO.AutoSize = True
        Me.X_TOLEDO.BackColor = System.Drawing.Color.Transparent
        Me.X_TOLEDO.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_TOLEDO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_TOLEDO.Location = New System.Drawing.Point(22, 65)
        Me.X_TOLEDO.Name = "X_TOLEDO"
        Me.X_TOLEDO.Size = New System.Drawing.Size(67, 17)
        Me.X_TOLEDO.TabIndex = 1
        Me.X_TOLEDO.Text = "TOLEDO"
        Me.X_TOLEDO.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.rdbToledoP05)
        Me.GroupBox1.Controls.Add(Me.X_URANO)
        Me.GroupBox1.Controls.Add(Me.X_PCSCALE)
        Me.GroupBox1.Controls.Add(Me.X_TOLEDO)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(18, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(558, 168)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MODELO "
        '
        'rdbToledoP05
        '
        Me.rdbToledoP05.AutoSize = True
        Me.rdbToledoP05.BackColor = System.Drawing.Color.Transparent
        Me.rdbToledoP05.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbToledoP05.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.rdbToledoP05.Location = New System.Drawing.Point(22, 98)
        Me.rdbToledoP05.Name = "rdbToledoP05"
        Me.rdbToledoP05.Size = New System.Drawing.Size(146, 17)
        Me.rdbToledoP05.TabIndex = 3
        Me.rdbToledoP05.Text = "TOLEDO P05(EX: 8217..)"
        Me.rdbToledoP05.UseVisualStyleBackColor = False
        '
        'X_URANO
        '
        Me.X_URANO.AutoSize = True
        Me.X_URANO.BackColor = System.Drawing.Color.Transparent
        Me.X_URANO.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_URANO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_URANO.Location = New System.Drawing.Point(22, 131)
        Me.X_URANO.Name = "X_URANO"
        Me.X_URANO.Size = New System.Drawing.Size(65, 17)
        Me.X_URANO.TabIndex = 2
        Me.X_URANO.Text = "URANO"
        Me.X_URANO.UseVisualStyleBackColor = False
        '
        'frm_Modelo_Balanca
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(593, 223)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Modelo_Balanca"
        Me.Text = "SELEÇÃO CONFIGURAÇÃO BALANÇA"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents X_PCSCALE As RadioButton
    Friend WithEvents X_TOLEDO As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents X_URANO As RadioButton
    Friend WithEvents rdbToledoP05 As RadioButton
End Class
