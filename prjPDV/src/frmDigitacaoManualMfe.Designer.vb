<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDigitacaoManualMfe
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
        Me.cmbBandeira = New System.Windows.Forms.ComboBox()
        Me.lbl_Pessoa_Compradora = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAutorizacaoPOS = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSequencial = New System.Windows.Forms.TextBox()
        Me.btnConfirmar = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBin = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDonoCartao = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDataExpiracao = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAdquirente = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtParcela = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtUltimosDigitos = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCodigoPagamento = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmbBandeira
        '
        Me.cmbBandeira.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmbBandeira.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBandeira.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBandeira.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmbBandeira.FormattingEnabled = True
        Me.cmbBandeira.Items.AddRange(New Object() {"01 Visa", "02 Mastercard", "03 American Express", "04 Sorocred", "05 Diners Club", "06 Elo", "07 Hipercard", "08 Aura", "09 Cabal", "10 Sodexo", "11 Cabal", "12 Green Card", "99 Outros"})
        Me.cmbBandeira.Location = New System.Drawing.Point(37, 49)
        Me.cmbBandeira.Name = "cmbBandeira"
        Me.cmbBandeira.Size = New System.Drawing.Size(387, 29)
        Me.cmbBandeira.TabIndex = 69
        '
        'lbl_Pessoa_Compradora
        '
        Me.lbl_Pessoa_Compradora.AutoSize = True
        Me.lbl_Pessoa_Compradora.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Pessoa_Compradora.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Pessoa_Compradora.Location = New System.Drawing.Point(32, 21)
        Me.lbl_Pessoa_Compradora.Name = "lbl_Pessoa_Compradora"
        Me.lbl_Pessoa_Compradora.Size = New System.Drawing.Size(112, 25)
        Me.lbl_Pessoa_Compradora.TabIndex = 70
        Me.lbl_Pessoa_Compradora.Text = "BANDEIRA:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(32, 81)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 25)
        Me.Label4.TabIndex = 72
        Me.Label4.Text = "AUTORIZAÇÃO:"
        '
        'txtAutorizacaoPOS
        '
        Me.txtAutorizacaoPOS.BackColor = System.Drawing.SystemColors.Window
        Me.txtAutorizacaoPOS.Location = New System.Drawing.Point(37, 110)
        Me.txtAutorizacaoPOS.Name = "txtAutorizacaoPOS"
        Me.txtAutorizacaoPOS.Size = New System.Drawing.Size(387, 20)
        Me.txtAutorizacaoPOS.TabIndex = 71
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(32, 494)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 25)
        Me.Label1.TabIndex = 74
        Me.Label1.Text = "SEQUENCIAL:"
        '
        'txtSequencial
        '
        Me.txtSequencial.BackColor = System.Drawing.SystemColors.Window
        Me.txtSequencial.Location = New System.Drawing.Point(37, 522)
        Me.txtSequencial.Name = "txtSequencial"
        Me.txtSequencial.Size = New System.Drawing.Size(387, 20)
        Me.txtSequencial.TabIndex = 73
        '
        'btnConfirmar
        '
        Me.btnConfirmar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfirmar.Location = New System.Drawing.Point(146, 560)
        Me.btnConfirmar.Name = "btnConfirmar"
        Me.btnConfirmar.Size = New System.Drawing.Size(129, 37)
        Me.btnConfirmar.TabIndex = 75
        Me.btnConfirmar.Text = "CONFIRMAR"
        Me.btnConfirmar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(32, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 25)
        Me.Label2.TabIndex = 77
        Me.Label2.Text = "BIN:"
        '
        'txtBin
        '
        Me.txtBin.BackColor = System.Drawing.SystemColors.Window
        Me.txtBin.Location = New System.Drawing.Point(37, 161)
        Me.txtBin.Name = "txtBin"
        Me.txtBin.Size = New System.Drawing.Size(387, 20)
        Me.txtBin.TabIndex = 76
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(32, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 25)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "DONO CARTÃO:"
        '
        'txtDonoCartao
        '
        Me.txtDonoCartao.BackColor = System.Drawing.SystemColors.Window
        Me.txtDonoCartao.Location = New System.Drawing.Point(37, 213)
        Me.txtDonoCartao.Name = "txtDonoCartao"
        Me.txtDonoCartao.Size = New System.Drawing.Size(387, 20)
        Me.txtDonoCartao.TabIndex = 78
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(32, 237)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(257, 25)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "DATA EXPIRAÇÃO(MM/YY):"
        '
        'txtDataExpiracao
        '
        Me.txtDataExpiracao.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataExpiracao.Location = New System.Drawing.Point(37, 265)
        Me.txtDataExpiracao.Name = "txtDataExpiracao"
        Me.txtDataExpiracao.Size = New System.Drawing.Size(387, 20)
        Me.txtDataExpiracao.TabIndex = 80
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(32, 288)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 25)
        Me.Label6.TabIndex = 83
        Me.Label6.Text = "ADQUIRENTE:"
        '
        'txtAdquirente
        '
        Me.txtAdquirente.BackColor = System.Drawing.SystemColors.Window
        Me.txtAdquirente.Location = New System.Drawing.Point(37, 317)
        Me.txtAdquirente.Name = "txtAdquirente"
        Me.txtAdquirente.Size = New System.Drawing.Size(387, 20)
        Me.txtAdquirente.TabIndex = 82
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(32, 340)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(109, 25)
        Me.Label7.TabIndex = 85
        Me.Label7.Text = "PARCELAS:"
        '
        'txtParcela
        '
        Me.txtParcela.BackColor = System.Drawing.SystemColors.Window
        Me.txtParcela.Location = New System.Drawing.Point(37, 368)
        Me.txtParcela.Name = "txtParcela"
        Me.txtParcela.Size = New System.Drawing.Size(387, 20)
        Me.txtParcela.TabIndex = 84
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(32, 391)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(196, 25)
        Me.Label8.TabIndex = 87
        Me.Label8.Text = "ÚLTIMOS 4 DÍGITOS:"
        '
        'txtUltimosDigitos
        '
        Me.txtUltimosDigitos.BackColor = System.Drawing.SystemColors.Window
        Me.txtUltimosDigitos.Location = New System.Drawing.Point(37, 419)
        Me.txtUltimosDigitos.Name = "txtUltimosDigitos"
        Me.txtUltimosDigitos.Size = New System.Drawing.Size(387, 20)
        Me.txtUltimosDigitos.TabIndex = 86
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(32, 442)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(214, 25)
        Me.Label9.TabIndex = 89
        Me.Label9.Text = "CÓDIGO PAGAMENTO:"
        '
        'txtCodigoPagamento
        '
        Me.txtCodigoPagamento.BackColor = System.Drawing.SystemColors.Window
        Me.txtCodigoPagamento.Location = New System.Drawing.Point(37, 470)
        Me.txtCodigoPagamento.Name = "txtCodigoPagamento"
        Me.txtCodigoPagamento.Size = New System.Drawing.Size(387, 20)
        Me.txtCodigoPagamento.TabIndex = 88
        '
        'frmDigitacaoManualMfe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 609)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtCodigoPagamento)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtUltimosDigitos)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtParcela)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtAdquirente)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtDataExpiracao)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDonoCartao)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtBin)
        Me.Controls.Add(Me.btnConfirmar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSequencial)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtAutorizacaoPOS)
        Me.Controls.Add(Me.lbl_Pessoa_Compradora)
        Me.Controls.Add(Me.cmbBandeira)
        Me.Name = "frmDigitacaoManualMfe"
        Me.Text = "Digitação Manual"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbBandeira As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Pessoa_Compradora As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAutorizacaoPOS As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSequencial As System.Windows.Forms.TextBox
    Friend WithEvents btnConfirmar As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBin As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDonoCartao As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDataExpiracao As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAdquirente As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtParcela As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtUltimosDigitos As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCodigoPagamento As System.Windows.Forms.TextBox
End Class
