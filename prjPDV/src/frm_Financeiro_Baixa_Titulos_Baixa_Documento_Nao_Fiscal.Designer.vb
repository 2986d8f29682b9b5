<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal))
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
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
        Me.lbl_Troco = New System.Windows.Forms.Label()
        Me.lab_VlRecebido = New System.Windows.Forms.Label()
        Me.txt_VlRecebido = New System.Windows.Forms.TextBox()
        Me.pnl_Cabecalho.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(271, 437)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 37)
        Me.btn_Confirmar.TabIndex = 5
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(384, 437)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(100, 37)
        Me.btn_Cancelar.TabIndex = 6
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'txt_VlPagamento
        '
        Me.txt_VlPagamento.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlPagamento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlPagamento.Enabled = False
        Me.txt_VlPagamento.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlPagamento.Location = New System.Drawing.Point(15, 150)
        Me.txt_VlPagamento.Name = "txt_VlPagamento"
        Me.txt_VlPagamento.Size = New System.Drawing.Size(221, 39)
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
        Me.Label4.Location = New System.Drawing.Point(10, 356)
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
        Me.cmb_FormaPagamento.Location = New System.Drawing.Point(15, 385)
        Me.cmb_FormaPagamento.Name = "cmb_FormaPagamento"
        Me.cmb_FormaPagamento.Size = New System.Drawing.Size(469, 37)
        Me.cmb_FormaPagamento.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(10, 279)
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
        Me.cmb_Tipo_Pagamento.Location = New System.Drawing.Point(15, 308)
        Me.cmb_Tipo_Pagamento.Name = "cmb_Tipo_Pagamento"
        Me.cmb_Tipo_Pagamento.Size = New System.Drawing.Size(469, 37)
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
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(499, 111)
        Me.pnl_Cabecalho.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(11, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(118, 18)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "NÚMERO DOC:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(11, 41)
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
        Me.Label9.Location = New System.Drawing.Point(11, 9)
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
        Me.lbl_ID.Location = New System.Drawing.Point(138, 73)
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
        Me.lbl_DtVencimento.Location = New System.Drawing.Point(138, 41)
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
        Me.lbl_Cliente.Location = New System.Drawing.Point(138, 9)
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
        Me.lab_VlPagamento.Location = New System.Drawing.Point(10, 121)
        Me.lab_VlPagamento.Name = "lab_VlPagamento"
        Me.lab_VlPagamento.Size = New System.Drawing.Size(233, 25)
        Me.lab_VlPagamento.TabIndex = 0
        Me.lab_VlPagamento.Text = "VALOR DOS TÍTULOS"
        '
        'lbl_Troco
        '
        Me.lbl_Troco.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Troco.Font = New System.Drawing.Font("Segoe UI", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Troco.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Troco.Location = New System.Drawing.Point(237, 226)
        Me.lbl_Troco.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Troco.Name = "lbl_Troco"
        Me.lbl_Troco.Size = New System.Drawing.Size(258, 38)
        Me.lbl_Troco.TabIndex = 59
        Me.lbl_Troco.Text = "Troco :  R$0,00"
        Me.lbl_Troco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_Troco.UseMnemonic = False
        Me.lbl_Troco.Visible = False
        '
        'lab_VlRecebido
        '
        Me.lab_VlRecebido.AutoSize = True
        Me.lab_VlRecebido.BackColor = System.Drawing.Color.Transparent
        Me.lab_VlRecebido.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlRecebido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_VlRecebido.Location = New System.Drawing.Point(10, 200)
        Me.lab_VlRecebido.Name = "lab_VlRecebido"
        Me.lab_VlRecebido.Size = New System.Drawing.Size(200, 25)
        Me.lab_VlRecebido.TabIndex = 58
        Me.lab_VlRecebido.Text = "VALOR RECEBIDO"
        '
        'txt_VlRecebido
        '
        Me.txt_VlRecebido.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_VlRecebido.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_VlRecebido.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlRecebido.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_VlRecebido.Location = New System.Drawing.Point(15, 229)
        Me.txt_VlRecebido.Name = "txt_VlRecebido"
        Me.txt_VlRecebido.Size = New System.Drawing.Size(218, 39)
        Me.txt_VlRecebido.TabIndex = 2
        Me.txt_VlRecebido.Text = "0,00"
        Me.txt_VlRecebido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(499, 488)
        Me.Controls.Add(Me.lbl_Troco)
        Me.Controls.Add(Me.lab_VlRecebido)
        Me.Controls.Add(Me.txt_VlRecebido)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmb_Tipo_Pagamento)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmb_FormaPagamento)
        Me.Controls.Add(Me.lab_VlPagamento)
        Me.Controls.Add(Me.txt_VlPagamento)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Financeiro_Baixa_Titulos_Baixa_Documento_Nao_Fiscal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EMISSÃO COMPROVANTE NÃO FISCAL"
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Cabecalho.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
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
    Friend WithEvents lbl_Troco As System.Windows.Forms.Label
    Friend WithEvents lab_VlRecebido As System.Windows.Forms.Label
    Friend WithEvents txt_VlRecebido As System.Windows.Forms.TextBox
End Class
