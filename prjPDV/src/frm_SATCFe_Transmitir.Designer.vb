<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_SATCFe_Transmitir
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_SATCFe_Transmitir))
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ed_Status_SATCFe = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ed_SATCFe = New System.Windows.Forms.TextBox()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.lab_Modelo_Impressao = New System.Windows.Forms.Label()
        Me.cmb_Modelo_Impressao = New System.Windows.Forms.ComboBox()
        Me.btn_Transmitir = New System.Windows.Forms.Button()
        Me.Time = New System.Windows.Forms.Timer(Me.components)
        Me.pnl_OK = New System.Windows.Forms.Panel()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.lab_Tipo_Emissao_SATCFe = New System.Windows.Forms.Label()
        Me.cmb_Tipo_Emissao_SATCFe = New System.Windows.Forms.ComboBox()
        Me.pnl_OK.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(5, 71)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(190, 19)
        Me.Label32.TabIndex = 102
        Me.Label32.Text = "Status Atual SAT CF-e"
        '
        'ed_Status_SATCFe
        '
        Me.ed_Status_SATCFe.Enabled = False
        Me.ed_Status_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ed_Status_SATCFe.Location = New System.Drawing.Point(5, 99)
        Me.ed_Status_SATCFe.Name = "ed_Status_SATCFe"
        Me.ed_Status_SATCFe.Size = New System.Drawing.Size(476, 27)
        Me.ed_Status_SATCFe.TabIndex = 100
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(5, 8)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(139, 19)
        Me.Label31.TabIndex = 101
        Me.Label31.Text = "Chave SAT CF-e"
        '
        'ed_SATCFe
        '
        Me.ed_SATCFe.Enabled = False
        Me.ed_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ed_SATCFe.Location = New System.Drawing.Point(5, 34)
        Me.ed_SATCFe.Name = "ed_SATCFe"
        Me.ed_SATCFe.Size = New System.Drawing.Size(476, 27)
        Me.ed_SATCFe.TabIndex = 99
        '
        'txt_Frete
        '
        Me.txt_Frete.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txt_Frete.Location = New System.Drawing.Point(5, 162)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 27)
        Me.txt_Frete.TabIndex = 13
        Me.txt_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(5, 136)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(52, 19)
        Me.Label39.TabIndex = 12
        Me.Label39.Text = "Frete"
        '
        'btn_Frete
        '
        Me.btn_Frete.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btn_Frete.Location = New System.Drawing.Point(65, 161)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(32, 29)
        Me.btn_Frete.TabIndex = 14
        Me.btn_Frete.TabStop = False
        Me.btn_Frete.Text = "..."
        Me.btn_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Frete.UseVisualStyleBackColor = True
        '
        'lbl_Frete
        '
        Me.lbl_Frete.AutoSize = True
        Me.lbl_Frete.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lbl_Frete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Frete.Location = New System.Drawing.Point(103, 166)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(61, 19)
        Me.lbl_Frete.TabIndex = 15
        Me.lbl_Frete.Text = "FRETE"
        '
        'lab_Modelo_Impressao
        '
        Me.lab_Modelo_Impressao.AutoSize = True
        Me.lab_Modelo_Impressao.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Modelo_Impressao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Modelo_Impressao.Location = New System.Drawing.Point(5, 11)
        Me.lab_Modelo_Impressao.Name = "lab_Modelo_Impressao"
        Me.lab_Modelo_Impressao.Size = New System.Drawing.Size(238, 19)
        Me.lab_Modelo_Impressao.TabIndex = 0
        Me.lab_Modelo_Impressao.Text = "Modelo Impressão SAT CF-e"
        '
        'cmb_Modelo_Impressao
        '
        Me.cmb_Modelo_Impressao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Modelo_Impressao.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Modelo_Impressao.FormattingEnabled = True
        Me.cmb_Modelo_Impressao.Items.AddRange(New Object() {"COMPLETA", "RESUMIDA"})
        Me.cmb_Modelo_Impressao.Location = New System.Drawing.Point(5, 38)
        Me.cmb_Modelo_Impressao.Name = "cmb_Modelo_Impressao"
        Me.cmb_Modelo_Impressao.Size = New System.Drawing.Size(476, 27)
        Me.cmb_Modelo_Impressao.TabIndex = 1
        '
        'btn_Transmitir
        '
        Me.btn_Transmitir.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn_Transmitir.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transmitir.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transmitir.Location = New System.Drawing.Point(160, 137)
        Me.btn_Transmitir.Name = "btn_Transmitir"
        Me.btn_Transmitir.Size = New System.Drawing.Size(162, 37)
        Me.btn_Transmitir.TabIndex = 16
        Me.btn_Transmitir.Tag = "btnTransmitirSATCFe"
        Me.btn_Transmitir.Text = "Transmitir SAT CF-e"
        Me.btn_Transmitir.UseVisualStyleBackColor = True
        '
        'Time
        '
        Me.Time.Enabled = True
        Me.Time.Interval = 50
        '
        'pnl_OK
        '
        Me.pnl_OK.Controls.Add(Me.Label32)
        Me.pnl_OK.Controls.Add(Me.ed_SATCFe)
        Me.pnl_OK.Controls.Add(Me.ed_Status_SATCFe)
        Me.pnl_OK.Controls.Add(Me.btn_Transmitir)
        Me.pnl_OK.Controls.Add(Me.Label31)
        Me.pnl_OK.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_OK.Location = New System.Drawing.Point(0, 198)
        Me.pnl_OK.Name = "pnl_OK"
        Me.pnl_OK.Size = New System.Drawing.Size(487, 181)
        Me.pnl_OK.TabIndex = 1
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.txt_Frete)
        Me.pnl_Principal.Controls.Add(Me.Label39)
        Me.pnl_Principal.Controls.Add(Me.btn_Frete)
        Me.pnl_Principal.Controls.Add(Me.lab_Modelo_Impressao)
        Me.pnl_Principal.Controls.Add(Me.lbl_Frete)
        Me.pnl_Principal.Controls.Add(Me.cmb_Modelo_Impressao)
        Me.pnl_Principal.Controls.Add(Me.lab_Tipo_Emissao_SATCFe)
        Me.pnl_Principal.Controls.Add(Me.cmb_Tipo_Emissao_SATCFe)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(487, 198)
        Me.pnl_Principal.TabIndex = 25
        Me.pnl_Principal.Visible = False
        '
        'lab_Tipo_Emissao_SATCFe
        '
        Me.lab_Tipo_Emissao_SATCFe.AutoSize = True
        Me.lab_Tipo_Emissao_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Tipo_Emissao_SATCFe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Tipo_Emissao_SATCFe.Location = New System.Drawing.Point(5, 74)
        Me.lab_Tipo_Emissao_SATCFe.Name = "lab_Tipo_Emissao_SATCFe"
        Me.lab_Tipo_Emissao_SATCFe.Size = New System.Drawing.Size(196, 19)
        Me.lab_Tipo_Emissao_SATCFe.TabIndex = 3
        Me.lab_Tipo_Emissao_SATCFe.Text = "Tipo Emissão SAT CF-e"
        '
        'cmb_Tipo_Emissao_SATCFe
        '
        Me.cmb_Tipo_Emissao_SATCFe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tipo_Emissao_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_Tipo_Emissao_SATCFe.FormattingEnabled = True
        Me.cmb_Tipo_Emissao_SATCFe.Items.AddRange(New Object() {"1-EMISSÃO NORMAL"})
        Me.cmb_Tipo_Emissao_SATCFe.Location = New System.Drawing.Point(5, 101)
        Me.cmb_Tipo_Emissao_SATCFe.Name = "cmb_Tipo_Emissao_SATCFe"
        Me.cmb_Tipo_Emissao_SATCFe.Size = New System.Drawing.Size(476, 27)
        Me.cmb_Tipo_Emissao_SATCFe.TabIndex = 24
        '
        'frm_SATCFe_Transmitir
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 379)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.pnl_OK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_SATCFe_Transmitir"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TRANSMITIR SAT CF-e"
        Me.pnl_OK.ResumeLayout(False)
        Me.pnl_OK.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Time As Timer
    Friend WithEvents btn_Transmitir As Button
    Friend WithEvents lab_Modelo_Impressao As Label
    Friend WithEvents cmb_Modelo_Impressao As ComboBox
    Friend WithEvents txt_Frete As TextBox
    Friend WithEvents Label39 As Label
    Friend WithEvents btn_Frete As Button
    Friend WithEvents lbl_Frete As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents ed_Status_SATCFe As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents ed_SATCFe As TextBox
    Friend WithEvents pnl_OK As Panel
    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents lab_Tipo_Emissao_SATCFe As Label
    Friend WithEvents cmb_Tipo_Emissao_SATCFe As ComboBox
End Class
