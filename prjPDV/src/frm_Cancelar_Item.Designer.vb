<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Cancelar_Item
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Cancelar_Item))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_NrItem = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(420, 37)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "CÓDIGO DO ITEM A CANCELAR:"
        '
        'txt_NrItem
        '
        Me.txt_NrItem.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrItem.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrItem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrItem.Location = New System.Drawing.Point(434, 10)
        Me.txt_NrItem.Name = "txt_NrItem"
        Me.txt_NrItem.Size = New System.Drawing.Size(195, 47)
        Me.txt_NrItem.TabIndex = 36
        Me.txt_NrItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(434, 58)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 23)
        Me.btn_Confirmar.TabIndex = 38
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(538, 58)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 39
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'frm_Cancelar_Item
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(636, 86)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_NrItem)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Cancelar_Item"
        Me.Text = "CANCELAR ITEM"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_NrItem As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
End Class
