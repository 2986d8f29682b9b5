<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Informar_CPF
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Informar_CPF))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_NrCNPJ = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Nome = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Endereco = New System.Windows.Forms.TextBox()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.chkEstrangeiro = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 21)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "CNPJ/CPF/IdEstrangeiro:"
        '
        'txt_NrCNPJ
        '
        Me.txt_NrCNPJ.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrCNPJ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrCNPJ.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrCNPJ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrCNPJ.Location = New System.Drawing.Point(242, 7)
        Me.txt_NrCNPJ.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_NrCNPJ.MaxLength = 14
        Me.txt_NrCNPJ.Name = "txt_NrCNPJ"
        Me.txt_NrCNPJ.Size = New System.Drawing.Size(309, 36)
        Me.txt_NrCNPJ.TabIndex = 0
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(242, 123)
        Me.btn_Confirmar.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(111, 44)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(357, 123)
        Me.btn_Cancelar.Margin = New System.Windows.Forms.Padding(2)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(115, 44)
        Me.btn_Cancelar.TabIndex = 4
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(56, 49)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 25)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "NOME:"
        '
        'txt_Nome
        '
        Me.txt_Nome.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Nome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Nome.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nome.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Nome.Location = New System.Drawing.Point(142, 44)
        Me.txt_Nome.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Nome.MaxLength = 250
        Me.txt_Nome.Name = "txt_Nome"
        Me.txt_Nome.Size = New System.Drawing.Size(452, 36)
        Me.txt_Nome.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(5, 85)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 25)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "ENDEREÇO:"
        '
        'txt_Endereco
        '
        Me.txt_Endereco.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Endereco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Endereco.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Endereco.Location = New System.Drawing.Point(142, 81)
        Me.txt_Endereco.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_Endereco.MaxLength = 50
        Me.txt_Endereco.Name = "txt_Endereco"
        Me.txt_Endereco.Size = New System.Drawing.Size(452, 36)
        Me.txt_Endereco.TabIndex = 2
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cliente.Location = New System.Drawing.Point(552, 7)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(43, 36)
        Me.btn_Cliente.TabIndex = 44
        Me.btn_Cliente.TabStop = False
        Me.btn_Cliente.Text = "..."
        Me.btn_Cliente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cliente.UseVisualStyleBackColor = True
        '
        'chkEstrangeiro
        '
        Me.chkEstrangeiro.AutoSize = True
        Me.chkEstrangeiro.Location = New System.Drawing.Point(489, 138)
        Me.chkEstrangeiro.Name = "chkEstrangeiro"
        Me.chkEstrangeiro.Size = New System.Drawing.Size(79, 17)
        Me.chkEstrangeiro.TabIndex = 45
        Me.chkEstrangeiro.Text = "Estrangeiro"
        Me.chkEstrangeiro.UseVisualStyleBackColor = True
        Me.chkEstrangeiro.Visible = False
        '
        'frm_Informar_CPF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(602, 169)
        Me.Controls.Add(Me.chkEstrangeiro)
        Me.Controls.Add(Me.btn_Cliente)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_Endereco)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_Nome)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_NrCNPJ)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Informar_CPF"
        Me.Text = "INFORME OS DADOS DO CLIENTE PARA O CUPOM FISCAL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_NrCNPJ As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Nome As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Endereco As System.Windows.Forms.TextBox
    Friend WithEvents btn_Cliente As System.Windows.Forms.Button
    Friend WithEvents chkEstrangeiro As System.Windows.Forms.CheckBox
End Class
