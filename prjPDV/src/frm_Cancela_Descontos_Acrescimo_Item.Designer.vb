<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Cancela_Descontos_Acrescimo_Item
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Cancela_Descontos_Acrescimo_Item))
        Me.Cmd_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_NrItem = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Cmd_Confirmar
        '
        Me.Cmd_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Confirmar.Location = New System.Drawing.Point(390, 45)
        Me.Cmd_Confirmar.Name = "Cmd_Confirmar"
        Me.Cmd_Confirmar.Size = New System.Drawing.Size(101, 23)
        Me.Cmd_Confirmar.TabIndex = 2
        Me.Cmd_Confirmar.Text = "&CONFIRMAR"
        Me.Cmd_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(495, 45)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 3
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(199, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 25)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "CÓDIGO DO ITEM:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_NrItem
        '
        Me.txt_NrItem.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrItem.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrItem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrItem.Location = New System.Drawing.Point(390, 8)
        Me.txt_NrItem.MaxLength = 9
        Me.txt_NrItem.Name = "txt_NrItem"
        Me.txt_NrItem.Size = New System.Drawing.Size(196, 29)
        Me.txt_NrItem.TabIndex = 0
        Me.txt_NrItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frm_Cancela_Descontos_Acrescimo_Item
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(598, 72)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_NrItem)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.Cmd_Confirmar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Cancela_Descontos_Acrescimo_Item"
        Me.Text = "CANCELAMENTO DESCONTOS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cmd_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_NrItem As System.Windows.Forms.TextBox
End Class
