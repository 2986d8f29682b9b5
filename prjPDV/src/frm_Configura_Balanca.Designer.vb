<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Configura_Balanca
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Configura_Balanca))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.txt_NrPorta_Balanca = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_NrBoundRate_Balanca = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Stop_Bits = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.X_LeitorBarras_Ativo = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_DataBits_Leitor = New System.Windows.Forms.TextBox()
        Me.txt_NrPorta_Leitor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_BoundRate_Leitor = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Valor.Location = New System.Drawing.Point(122, 22)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(108, 30)
        Me.lbl_Valor.TabIndex = 3
        Me.lbl_Valor.Text = "PORTA"
        Me.lbl_Valor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_NrPorta_Balanca
        '
        Me.txt_NrPorta_Balanca.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrPorta_Balanca.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrPorta_Balanca.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPorta_Balanca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrPorta_Balanca.Location = New System.Drawing.Point(236, 19)
        Me.txt_NrPorta_Balanca.MaxLength = 5
        Me.txt_NrPorta_Balanca.Name = "txt_NrPorta_Balanca"
        Me.txt_NrPorta_Balanca.Size = New System.Drawing.Size(208, 44)
        Me.txt_NrPorta_Balanca.TabIndex = 0
        Me.txt_NrPorta_Balanca.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.ForeColor = System.Drawing.Color.Black
        Me.btn_Confirmar.Location = New System.Drawing.Point(248, 346)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(110, 23)
        Me.btn_Confirmar.TabIndex = 4
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.ForeColor = System.Drawing.Color.Black
        Me.btn_Cancelar.Location = New System.Drawing.Point(366, 346)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(90, 23)
        Me.btn_Cancelar.TabIndex = 5
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(79, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 30)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "BOUND RATE"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_NrBoundRate_Balanca
        '
        Me.txt_NrBoundRate_Balanca.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrBoundRate_Balanca.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrBoundRate_Balanca.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrBoundRate_Balanca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrBoundRate_Balanca.Location = New System.Drawing.Point(236, 61)
        Me.txt_NrBoundRate_Balanca.Name = "txt_NrBoundRate_Balanca"
        Me.txt_NrBoundRate_Balanca.Size = New System.Drawing.Size(208, 44)
        Me.txt_NrBoundRate_Balanca.TabIndex = 1
        Me.txt_NrBoundRate_Balanca.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txt_Stop_Bits)
        Me.GroupBox1.Controls.Add(Me.txt_NrPorta_Balanca)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lbl_Valor)
        Me.GroupBox1.Controls.Add(Me.txt_NrBoundRate_Balanca)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(505, 151)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "BALANÇA  "
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(79, 105)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 30)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "STOP BITS"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Stop_Bits
        '
        Me.txt_Stop_Bits.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Stop_Bits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Stop_Bits.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Stop_Bits.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_Stop_Bits.Location = New System.Drawing.Point(236, 103)
        Me.txt_Stop_Bits.Name = "txt_Stop_Bits"
        Me.txt_Stop_Bits.Size = New System.Drawing.Size(208, 44)
        Me.txt_Stop_Bits.TabIndex = 9
        Me.txt_Stop_Bits.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.X_LeitorBarras_Ativo)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txt_DataBits_Leitor)
        Me.GroupBox2.Controls.Add(Me.txt_NrPorta_Leitor)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txt_BoundRate_Leitor)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 166)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(505, 174)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "LEITOR CÓDIGO BARRAS    "
        '
        'X_LeitorBarras_Ativo
        '
        Me.X_LeitorBarras_Ativo.AutoSize = True
        Me.X_LeitorBarras_Ativo.Checked = True
        Me.X_LeitorBarras_Ativo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.X_LeitorBarras_Ativo.Location = New System.Drawing.Point(236, 21)
        Me.X_LeitorBarras_Ativo.Name = "X_LeitorBarras_Ativo"
        Me.X_LeitorBarras_Ativo.Size = New System.Drawing.Size(110, 23)
        Me.X_LeitorBarras_Ativo.TabIndex = 0
        Me.X_LeitorBarras_Ativo.Text = "Leitor Ativo"
        Me.X_LeitorBarras_Ativo.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(80, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 30)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "DATA BITS"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DataBits_Leitor
        '
        Me.txt_DataBits_Leitor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DataBits_Leitor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DataBits_Leitor.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DataBits_Leitor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DataBits_Leitor.Location = New System.Drawing.Point(236, 128)
        Me.txt_DataBits_Leitor.MaxLength = 1
        Me.txt_DataBits_Leitor.Name = "txt_DataBits_Leitor"
        Me.txt_DataBits_Leitor.Size = New System.Drawing.Size(208, 44)
        Me.txt_DataBits_Leitor.TabIndex = 3
        Me.txt_DataBits_Leitor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_NrPorta_Leitor
        '
        Me.txt_NrPorta_Leitor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_NrPorta_Leitor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NrPorta_Leitor.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPorta_Leitor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_NrPorta_Leitor.Location = New System.Drawing.Point(236, 44)
        Me.txt_NrPorta_Leitor.MaxLength = 5
        Me.txt_NrPorta_Leitor.Name = "txt_NrPorta_Leitor"
        Me.txt_NrPorta_Leitor.Size = New System.Drawing.Size(208, 44)
        Me.txt_NrPorta_Leitor.TabIndex = 1
        Me.txt_NrPorta_Leitor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(80, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 30)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "BOUND RATE"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(122, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 30)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "PORTA"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_BoundRate_Leitor
        '
        Me.txt_BoundRate_Leitor.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_BoundRate_Leitor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_BoundRate_Leitor.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_BoundRate_Leitor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_BoundRate_Leitor.Location = New System.Drawing.Point(236, 86)
        Me.txt_BoundRate_Leitor.MaxLength = 6
        Me.txt_BoundRate_Leitor.Name = "txt_BoundRate_Leitor"
        Me.txt_BoundRate_Leitor.Size = New System.Drawing.Size(208, 44)
        Me.txt_BoundRate_Leitor.TabIndex = 2
        Me.txt_BoundRate_Leitor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frm_Configura_Balanca
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(533, 379)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Configura_Balanca"
        Me.Text = "CONFIGURAR BALANÇA"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_Valor As Label
    Friend WithEvents txt_NrPorta_Balanca As TextBox
    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents txt_NrBoundRate_Balanca As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txt_NrPorta_Leitor As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txt_BoundRate_Leitor As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txt_DataBits_Leitor As TextBox
    Friend WithEvents X_LeitorBarras_Ativo As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txt_Stop_Bits As TextBox
End Class
