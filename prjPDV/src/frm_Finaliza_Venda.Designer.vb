<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Finaliza_Venda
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
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lbl_Vendedor = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txt_Vendedor = New System.Windows.Forms.TextBox()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Cliente = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_VlPagar = New System.Windows.Forms.TextBox()
        Me.cmb_FormaPagamento = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(574, 360)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(76, 23)
        Me.btn_Confirmar.TabIndex = 1
        Me.btn_Confirmar.Text = "&Confirmar"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(656, 360)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancelar.TabIndex = 2
        Me.btn_Cancelar.Text = "Cancela&r"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_Vendedor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(137, 123)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(149, 29)
        Me.lbl_Vendedor.TabIndex = 71
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(12, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(149, 29)
        Me.Label10.TabIndex = 70
        Me.Label10.Text = "VENDEDOR"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Vendedor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txt_Vendedor.Location = New System.Drawing.Point(12, 119)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(119, 36)
        Me.txt_Vendedor.TabIndex = 64
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cliente.Location = New System.Drawing.Point(137, 53)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(119, 29)
        Me.lbl_Cliente.TabIndex = 69
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(12, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 29)
        Me.Label8.TabIndex = 62
        Me.Label8.Text = "CLIENTE"
        '
        'txt_Cliente
        '
        Me.txt_Cliente.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Cliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Cliente.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txt_Cliente.Location = New System.Drawing.Point(12, 49)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(119, 36)
        Me.txt_Cliente.TabIndex = 63
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(12, 237)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(207, 29)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = "VALOR A PAGAR"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(12, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(260, 29)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "FORMA PAGAMENTO"
        '
        'txt_VlPagar
        '
        Me.txt_VlPagar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlPagar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlPagar.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlPagar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlPagar.Location = New System.Drawing.Point(12, 267)
        Me.txt_VlPagar.Name = "txt_VlPagar"
        Me.txt_VlPagar.Size = New System.Drawing.Size(201, 44)
        Me.txt_VlPagar.TabIndex = 66
        Me.txt_VlPagar.Text = "0,00"
        Me.txt_VlPagar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmb_FormaPagamento
        '
        Me.cmb_FormaPagamento.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmb_FormaPagamento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmb_FormaPagamento.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmb_FormaPagamento.FormattingEnabled = True
        Me.cmb_FormaPagamento.Items.AddRange(New Object() {"Cartão Visa", "Cartão Redecard", "Cartão Amex", "Cartão Tecban", "Cheque", "Cheque Tecban", "Dinheiro", "Ticket"})
        Me.cmb_FormaPagamento.Location = New System.Drawing.Point(12, 189)
        Me.cmb_FormaPagamento.Name = "cmb_FormaPagamento"
        Me.cmb_FormaPagamento.Size = New System.Drawing.Size(356, 44)
        Me.cmb_FormaPagamento.TabIndex = 65
        '
        'frm_Finaliza_Venda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(743, 395)
        Me.Controls.Add(Me.lbl_Vendedor)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txt_Vendedor)
        Me.Controls.Add(Me.lbl_Cliente)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txt_Cliente)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txt_VlPagar)
        Me.Controls.Add(Me.cmb_FormaPagamento)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Finaliza_Venda"
        Me.Text = "FECHAMENTO DE VENDA"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Cliente As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Cliente As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_VlPagar As System.Windows.Forms.TextBox
    Friend WithEvents cmb_FormaPagamento As System.Windows.Forms.ComboBox
End Class
