<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBuscaPos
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
        Me.txtValorPOS = New System.Windows.Forms.TextBox()
        Me.lbl_Pessoa_Compradora = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.cmbPos = New System.Windows.Forms.ComboBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtValorPOS
        '
        Me.txtValorPOS.BackColor = System.Drawing.SystemColors.Window
        Me.txtValorPOS.Location = New System.Drawing.Point(8, 115)
        Me.txtValorPOS.Name = "txtValorPOS"
        Me.txtValorPOS.Size = New System.Drawing.Size(387, 20)
        Me.txtValorPOS.TabIndex = 3
        '
        'lbl_Pessoa_Compradora
        '
        Me.lbl_Pessoa_Compradora.AutoSize = True
        Me.lbl_Pessoa_Compradora.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Pessoa_Compradora.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Pessoa_Compradora.Location = New System.Drawing.Point(3, 20)
        Me.lbl_Pessoa_Compradora.Name = "lbl_Pessoa_Compradora"
        Me.lbl_Pessoa_Compradora.Size = New System.Drawing.Size(54, 25)
        Me.lbl_Pessoa_Compradora.TabIndex = 64
        Me.lbl_Pessoa_Compradora.Text = "POS:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(3, 87)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 25)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "VALOR:"
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirmar.Location = New System.Drawing.Point(202, 153)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(129, 37)
        Me.btnConfirmar.TabIndex = 67
        Me.btnConfirmar.Text = "CONFIRMAR"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        '
        'cmbPos
        '
        Me.cmbPos.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmbPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPos.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPos.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmbPos.FormattingEnabled = True
        Me.cmbPos.Location = New System.Drawing.Point(8, 48)
        Me.cmbPos.Name = "cmbPos"
        Me.cmbPos.Size = New System.Drawing.Size(387, 29)
        Me.cmbPos.TabIndex = 68
        '
        'btnCancelar
        '
        Me.btnCancelar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Location = New System.Drawing.Point(67, 153)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(129, 37)
        Me.btnCancelar.TabIndex = 69
        Me.btnCancelar.Text = "CANCELAR"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'frmBuscaPos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 217)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.cmbPos)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbl_Pessoa_Compradora)
        Me.Controls.Add(Me.txtValorPOS)
        Me.Name = "frmBuscaPos"
        Me.Text = "Consulta POS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtValorPOS As TextBox
    Friend WithEvents lbl_Pessoa_Compradora As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnConfirmar As Button
    Friend WithEvents cmbPos As ComboBox
    Friend WithEvents btnCancelar As Button
End Class
