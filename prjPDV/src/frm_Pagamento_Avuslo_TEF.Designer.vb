<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Pagamento_Avuslo_TEF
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Pagamento_Avuslo_TEF))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.cmb_Rede = New System.Windows.Forms.ComboBox()
        Me.txt_VlPagamento = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmb_FormaPagamento = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_Tipo_Pagamento = New System.Windows.Forms.ComboBox()
        Me.pnl_Cabecalho = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbl_ID = New System.Windows.Forms.Label()
        Me.lbl_DtVencimento = New System.Windows.Forms.Label()
        Me.lbl_Cliente = New System.Windows.Forms.Label()
        Me.lab_VlPagamento = New System.Windows.Forms.Label()
        Me.lab_VlPagamento_Multiplo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_VlSaldo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_VlJuros = New System.Windows.Forms.TextBox()
        Me.lbl_Cod_Lancamento = New System.Windows.Forms.Label()
        Me.pnl_Cabecalho.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.AutoSize = True
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Valor.Location = New System.Drawing.Point(15, 395)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(373, 25)
        Me.lbl_Valor.TabIndex = 6
        Me.lbl_Valor.Text = "SELECIONE A REDE PARA INICIAR"
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(304, 469)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(104, 23)
        Me.btn_Confirmar.TabIndex = 8
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(414, 469)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(104, 23)
        Me.btn_Cancelar.TabIndex = 9
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'cmb_Rede
        '
        Me.cmb_Rede.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.cmb_Rede.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Rede.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmb_Rede.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmb_Rede.FormattingEnabled = True
        Me.cmb_Rede.Items.AddRange(New Object() {"VISANET", "REDECARD", "HIPERCARD", "AMEX", "BANRISUL", "TECBAN"})
        Me.cmb_Rede.Location = New System.Drawing.Point(15, 426)
        Me.cmb_Rede.Name = "cmb_Rede"
        Me.cmb_Rede.Size = New System.Drawing.Size(503, 37)
        Me.cmb_Rede.TabIndex = 7
        '
        'txt_VlPagamento
        '
        Me.txt_VlPagamento.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlPagamento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlPagamento.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlPagamento.Location = New System.Drawing.Point(333, 160)
        Me.txt_VlPagamento.Name = "txt_VlPagamento"
        Me.txt_VlPagamento.Size = New System.Drawing.Size(185, 39)
        Me.txt_VlPagamento.TabIndex = 1
        Me.txt_VlPagamento.Text = "0,00"
        Me.txt_VlPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(15, 313)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 25)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "FORMA DE PAGAMENTO"
        '
        'cmb_FormaPagamento
        '
        Me.cmb_FormaPagamento.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmb_FormaPagamento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FormaPagamento.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmb_FormaPagamento.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmb_FormaPagamento.FormattingEnabled = True
        Me.cmb_FormaPagamento.Location = New System.Drawing.Point(15, 346)
        Me.cmb_FormaPagamento.Name = "cmb_FormaPagamento"
        Me.cmb_FormaPagamento.Size = New System.Drawing.Size(503, 37)
        Me.cmb_FormaPagamento.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(15, 232)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(241, 25)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "TIPO DE PAGAMENTO"
        '
        'cmb_Tipo_Pagamento
        '
        Me.cmb_Tipo_Pagamento.BackColor = System.Drawing.Color.LightSteelBlue
        Me.cmb_Tipo_Pagamento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tipo_Pagamento.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.cmb_Tipo_Pagamento.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmb_Tipo_Pagamento.FormattingEnabled = True
        Me.cmb_Tipo_Pagamento.Location = New System.Drawing.Point(15, 265)
        Me.cmb_Tipo_Pagamento.Name = "cmb_Tipo_Pagamento"
        Me.cmb_Tipo_Pagamento.Size = New System.Drawing.Size(503, 37)
        Me.cmb_Tipo_Pagamento.TabIndex = 3
        '
        'pnl_Cabecalho
        '
        Me.pnl_Cabecalho.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Cabecalho.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Cabecalho.Controls.Add(Me.Label7)
        Me.pnl_Cabecalho.Controls.Add(Me.Label8)
        Me.pnl_Cabecalho.Controls.Add(Me.Label9)
        Me.pnl_Cabecalho.Controls.Add(Me.lbl_ID)
        Me.pnl_Cabecalho.Controls.Add(Me.lbl_DtVencimento)
        Me.pnl_Cabecalho.Controls.Add(Me.lbl_Cliente)
        Me.pnl_Cabecalho.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cabecalho.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Cabecalho.Name = "pnl_Cabecalho"
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(555, 111)
        Me.pnl_Cabecalho.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(16, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 18)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "CÓDIGO TÍTULO:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(16, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 18)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "VENCIMENTO:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(16, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 18)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "CLIENTE:"
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_ID.Location = New System.Drawing.Point(171, 73)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(71, 18)
        Me.lbl_ID.TabIndex = 3
        Me.lbl_ID.Text = "CODIGO"
        '
        'lbl_DtVencimento
        '
        Me.lbl_DtVencimento.AutoSize = True
        Me.lbl_DtVencimento.BackColor = System.Drawing.Color.Transparent
        Me.lbl_DtVencimento.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtVencimento.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_DtVencimento.Location = New System.Drawing.Point(171, 41)
        Me.lbl_DtVencimento.Name = "lbl_DtVencimento"
        Me.lbl_DtVencimento.Size = New System.Drawing.Size(155, 18)
        Me.lbl_DtVencimento.TabIndex = 2
        Me.lbl_DtVencimento.Text = "DATA VENCIMENTO"
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.AutoSize = True
        Me.lbl_Cliente.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cliente.Location = New System.Drawing.Point(171, 9)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(73, 18)
        Me.lbl_Cliente.TabIndex = 1
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'lab_VlPagamento
        '
        Me.lab_VlPagamento.AutoSize = True
        Me.lab_VlPagamento.BackColor = System.Drawing.Color.Transparent
        Me.lab_VlPagamento.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlPagamento.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_VlPagamento.Location = New System.Drawing.Point(333, 127)
        Me.lab_VlPagamento.Name = "lab_VlPagamento"
        Me.lab_VlPagamento.Size = New System.Drawing.Size(186, 25)
        Me.lab_VlPagamento.TabIndex = 0
        Me.lab_VlPagamento.Text = "VL. PAGAMENTO"
        '
        'lab_VlPagamento_Multiplo
        '
        Me.lab_VlPagamento_Multiplo.AutoSize = True
        Me.lab_VlPagamento_Multiplo.BackColor = System.Drawing.Color.Transparent
        Me.lab_VlPagamento_Multiplo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlPagamento_Multiplo.ForeColor = System.Drawing.Color.Maroon
        Me.lab_VlPagamento_Multiplo.Location = New System.Drawing.Point(17, 204)
        Me.lab_VlPagamento_Multiplo.Name = "lab_VlPagamento_Multiplo"
        Me.lab_VlPagamento_Multiplo.Size = New System.Drawing.Size(262, 19)
        Me.lab_VlPagamento_Multiplo.TabIndex = 11
        Me.lab_VlPagamento_Multiplo.Text = "Desabilitada [Pagto. Múltiplos]"
        Me.lab_VlPagamento_Multiplo.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(17, 127)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 25)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "SALDO"
        '
        'txt_VlSaldo
        '
        Me.txt_VlSaldo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlSaldo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlSaldo.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlSaldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlSaldo.Location = New System.Drawing.Point(17, 160)
        Me.txt_VlSaldo.Name = "txt_VlSaldo"
        Me.txt_VlSaldo.ReadOnly = True
        Me.txt_VlSaldo.Size = New System.Drawing.Size(150, 39)
        Me.txt_VlSaldo.TabIndex = 13
        Me.txt_VlSaldo.Text = "0,00"
        Me.txt_VlSaldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(177, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 25)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "JUROS"
        '
        'txt_VlJuros
        '
        Me.txt_VlJuros.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlJuros.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlJuros.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlJuros.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlJuros.Location = New System.Drawing.Point(177, 160)
        Me.txt_VlJuros.Name = "txt_VlJuros"
        Me.txt_VlJuros.ReadOnly = True
        Me.txt_VlJuros.Size = New System.Drawing.Size(150, 39)
        Me.txt_VlJuros.TabIndex = 15
        Me.txt_VlJuros.Text = "0,00"
        Me.txt_VlJuros.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Cod_Lancamento
        '
        Me.lbl_Cod_Lancamento.AutoSize = True
        Me.lbl_Cod_Lancamento.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Cod_Lancamento.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod_Lancamento.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Cod_Lancamento.Location = New System.Drawing.Point(577, 134)
        Me.lbl_Cod_Lancamento.Name = "lbl_Cod_Lancamento"
        Me.lbl_Cod_Lancamento.Size = New System.Drawing.Size(151, 18)
        Me.lbl_Cod_Lancamento.TabIndex = 16
        Me.lbl_Cod_Lancamento.Text = "COD LANCAMENTO"
        '
        'frm_Pagamento_Avuslo_TEF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(555, 518)
        Me.Controls.Add(Me.lbl_Cod_Lancamento)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_VlJuros)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_VlSaldo)
        Me.Controls.Add(Me.lab_VlPagamento_Multiplo)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmb_Tipo_Pagamento)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmb_FormaPagamento)
        Me.Controls.Add(Me.lab_VlPagamento)
        Me.Controls.Add(Me.txt_VlPagamento)
        Me.Controls.Add(Me.cmb_Rede)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Pagamento_Avuslo_TEF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PAGAMENTO AVULSO - TEF"
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Cabecalho.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Valor As System.Windows.Forms.Label
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents cmb_Rede As System.Windows.Forms.ComboBox
    Friend WithEvents txt_VlPagamento As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmb_FormaPagamento As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmb_Tipo_Pagamento As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_Cabecalho As System.Windows.Forms.Panel
    Friend WithEvents lbl_ID As System.Windows.Forms.Label
    Friend WithEvents lbl_DtVencimento As System.Windows.Forms.Label
    Friend WithEvents lbl_Cliente As System.Windows.Forms.Label
    Friend WithEvents lab_VlPagamento As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lab_VlPagamento_Multiplo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_VlSaldo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_VlJuros As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Cod_Lancamento As System.Windows.Forms.Label
End Class
