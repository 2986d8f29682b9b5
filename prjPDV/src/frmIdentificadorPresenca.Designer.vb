<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIdentificadorPresenca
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIdentificadorPresenca))
        Me.lbl_Valor = New System.Windows.Forms.Label()
        Me.txtFrete = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.labTransportador = New System.Windows.Forms.Label()
        Me.lblTransportador = New System.Windows.Forms.Label()
        Me.txtTransportador = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lab = New System.Windows.Forms.Label()
        Me.cmbModalidadeFrete = New System.Windows.Forms.ComboBox()
        Me.cmbIndicadorPresenca = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lbl_Valor
        '
        Me.lbl_Valor.AutoSize = True
        Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Valor.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Valor.Location = New System.Drawing.Point(8, 218)
        Me.lbl_Valor.Name = "lbl_Valor"
        Me.lbl_Valor.Size = New System.Drawing.Size(189, 30)
        Me.lbl_Valor.TabIndex = 37
        Me.lbl_Valor.Text = "VALOR DO FRETE:"
        '
        'txtFrete
        '
        Me.txtFrete.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtFrete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFrete.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFrete.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFrete.Location = New System.Drawing.Point(320, 214)
        Me.txtFrete.MaxLength = 9
        Me.txtFrete.Name = "txtFrete"
        Me.txtFrete.Size = New System.Drawing.Size(194, 39)
        Me.txtFrete.TabIndex = 0
        Me.txtFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(320, 264)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 23)
        Me.btn_Confirmar.TabIndex = 1
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(423, 264)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(91, 23)
        Me.btn_Cancelar.TabIndex = 2
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'labTransportador
        '
        Me.labTransportador.AutoSize = True
        Me.labTransportador.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTransportador.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.labTransportador.Location = New System.Drawing.Point(12, 131)
        Me.labTransportador.Name = "labTransportador"
        Me.labTransportador.Size = New System.Drawing.Size(147, 21)
        Me.labTransportador.TabIndex = 59
        Me.labTransportador.Text = "TRANSPORTADOR"
        '
        'lblTransportador
        '
        Me.lblTransportador.AutoSize = True
        Me.lblTransportador.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransportador.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblTransportador.Location = New System.Drawing.Point(129, 164)
        Me.lblTransportador.Name = "lblTransportador"
        Me.lblTransportador.Size = New System.Drawing.Size(147, 21)
        Me.lblTransportador.TabIndex = 61
        Me.lblTransportador.Text = "TRANSPORTADOR"
        '
        'txtTransportador
        '
        Me.txtTransportador.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtTransportador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTransportador.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTransportador.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtTransportador.Location = New System.Drawing.Point(12, 159)
        Me.txtTransportador.Name = "txtTransportador"
        Me.txtTransportador.Size = New System.Drawing.Size(109, 29)
        Me.txtTransportador.TabIndex = 60
        Me.txtTransportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 21)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "MODALIDADE DE FRETE"
        '
        'Lab
        '
        Me.Lab.AutoSize = True
        Me.Lab.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Lab.Location = New System.Drawing.Point(12, 9)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(210, 21)
        Me.Lab.TabIndex = 63
        Me.Lab.Text = "INDICADOR DE PRESENÇA"
        '
        'cmbModalidadeFrete
        '
        Me.cmbModalidadeFrete.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmbModalidadeFrete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModalidadeFrete.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModalidadeFrete.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmbModalidadeFrete.FormattingEnabled = True
        Me.cmbModalidadeFrete.Items.AddRange(New Object() {"0 - Contratação do Frete por conta do Remetente (CIF)", "1 - Contratação do Frete por conta do Destinatário (FOB)", "2 - Contratação do Frete por conta de Terceiros", "3 - Transporte Próprio por conta do Remetente", "4 - Transporte Próprio por conta do Destinatário", "9 - Sem Ocorrência de Transporte"})
        Me.cmbModalidadeFrete.Location = New System.Drawing.Point(16, 93)
        Me.cmbModalidadeFrete.Name = "cmbModalidadeFrete"
        Me.cmbModalidadeFrete.Size = New System.Drawing.Size(471, 29)
        Me.cmbModalidadeFrete.TabIndex = 64
        '
        'cmbIndicadorPresenca
        '
        Me.cmbIndicadorPresenca.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmbIndicadorPresenca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicadorPresenca.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIndicadorPresenca.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmbIndicadorPresenca.FormattingEnabled = True
        Me.cmbIndicadorPresenca.Items.AddRange(New Object() {"1 - Operação presencial", "2 - Operação não presencial, pela Internet", "3 - Operação não presencial, Teleatendimento", "4 - NFC-e em operação com entrega a domicílio", "5 - Operação presencial, fora do estabelecimento", "9 - Operação não presencial, outro"})
        Me.cmbIndicadorPresenca.Location = New System.Drawing.Point(16, 33)
        Me.cmbIndicadorPresenca.Name = "cmbIndicadorPresenca"
        Me.cmbIndicadorPresenca.Size = New System.Drawing.Size(471, 29)
        Me.cmbIndicadorPresenca.TabIndex = 65
        '
        'frmIdentificadorPresenca
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(532, 299)
        Me.Controls.Add(Me.cmbIndicadorPresenca)
        Me.Controls.Add(Me.cmbModalidadeFrete)
        Me.Controls.Add(Me.Lab)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.labTransportador)
        Me.Controls.Add(Me.lblTransportador)
        Me.Controls.Add(Me.txtTransportador)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Valor)
        Me.Controls.Add(Me.txtFrete)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIdentificadorPresenca"
        Me.Text = "INDICADOR PRESENÇA"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Valor As Label
    Friend WithEvents txtFrete As TextBox
    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents labTransportador As Label
    Friend WithEvents lblTransportador As Label
    Friend WithEvents txtTransportador As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Lab As Label
    Friend WithEvents cmbModalidadeFrete As ComboBox
    Friend WithEvents cmbIndicadorPresenca As ComboBox
End Class
