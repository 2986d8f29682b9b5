<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Programa_Forma_Pagamento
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Programa_Forma_Pagamento))
        Me.lbl_Valor = New System.Windows.Forms.Label
        Me.txt_Forma_Pagamento = New System.Windows.Forms.TextBox
        Me.btn_Confirmar = New System.Windows.Forms.Button
        Me.btn_Cancelar = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_NrFrPagto = New System.Windows.Forms.TextBox
        Me.X_Tef = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.AutoSize = True
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lbl_Valor.Location = New System.Drawing.Point(12, 39)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(279, 25)
        Me.lbl_Valor.TabIndex = 37
        Me.lbl_Valor.Text = "FORMA DE PAGAMENTO.:"
        '
        'txt_Forma_Pagamento
        '
        Me.txt_Forma_Pagamento.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Forma_Pagamento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Forma_Pagamento.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Forma_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Forma_Pagamento.Location = New System.Drawing.Point(373, 30)
        Me.txt_Forma_Pagamento.Name = "txt_Forma_Pagamento"
        Me.txt_Forma_Pagamento.Size = New System.Drawing.Size(203, 39)
        Me.txt_Forma_Pagamento.TabIndex = 0
        Me.txt_Forma_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(373, 157)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(102, 23)
        Me.btn_Confirmar.TabIndex = 2
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(481, 157)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(95, 23)
        Me.btn_Cancelar.TabIndex = 3
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(61, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(241, 25)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "NÚMERO FR. PAGTO.:"
        '
        'txt_NrFrPagto
        '
        Me.txt_NrFrPagto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrFrPagto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrFrPagto.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrFrPagto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrFrPagto.Location = New System.Drawing.Point(373, 79)
        Me.txt_NrFrPagto.Name = "txt_NrFrPagto"
        Me.txt_NrFrPagto.Size = New System.Drawing.Size(203, 39)
        Me.txt_NrFrPagto.TabIndex = 1
        Me.txt_NrFrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'X_Tef
        '
        Me.X_Tef.AutoSize = True
        Me.X_Tef.BackColor = System.Drawing.Color.Transparent
        Me.X_Tef.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Tef.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.X_Tef.Location = New System.Drawing.Point(373, 131)
        Me.X_Tef.Name = "X_Tef"
        Me.X_Tef.Size = New System.Drawing.Size(97, 17)
        Me.X_Tef.TabIndex = 40
        Me.X_Tef.Text = "PERMITIR TEF"
        Me.X_Tef.UseVisualStyleBackColor = False
        '
        'frm_Programa_Forma_Pagamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(582, 187)
        Me.Controls.Add(Me.X_Tef)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_NrFrPagto)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Controls.Add(Me.txt_Forma_Pagamento)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Programa_Forma_Pagamento"
        Me.Text = "PROGRAMAR FORMA DE PAGAMENTO"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Valor As System.Windows.Forms.Label
    Friend WithEvents txt_Forma_Pagamento As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_NrFrPagto As System.Windows.Forms.TextBox
    Friend WithEvents X_Tef As System.Windows.Forms.CheckBox
End Class
