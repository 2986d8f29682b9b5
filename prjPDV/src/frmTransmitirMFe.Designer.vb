<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransmitirMFe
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
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.btn_Transmitir = New System.Windows.Forms.Button()
        Me.ed_SATCFe = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_Frete = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btn_Frete = New System.Windows.Forms.Button()
        Me.lab_Modelo_Impressao = New System.Windows.Forms.Label()
        Me.lbl_Frete = New System.Windows.Forms.Label()
        Me.cmb_Modelo_Impressao = New System.Windows.Forms.ComboBox()
        Me.lab_Tipo_Emissao_SATCFe = New System.Windows.Forms.Label()
        Me.cmb_Tipo_Emissao_SATCFe = New System.Windows.Forms.ComboBox()
        Me.pnl_Principal.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.btn_Transmitir)
        Me.pnl_Principal.Controls.Add(Me.ed_SATCFe)
        Me.pnl_Principal.Controls.Add(Me.Label31)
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
        Me.pnl_Principal.Size = New System.Drawing.Size(487, 324)
        Me.pnl_Principal.TabIndex = 26
        Me.pnl_Principal.Visible = False
        '
        'btn_Transmitir
        '
        Me.btn_Transmitir.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btn_Transmitir.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transmitir.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transmitir.Location = New System.Drawing.Point(149, 278)
        Me.btn_Transmitir.Name = "btn_Transmitir"
        Me.btn_Transmitir.Size = New System.Drawing.Size(162, 37)
        Me.btn_Transmitir.TabIndex = 104
        Me.btn_Transmitir.Tag = "btnTransmitirSATCFe"
        Me.btn_Transmitir.Text = "Transmitir MFe"
        Me.btn_Transmitir.UseVisualStyleBackColor = True
        '
        'ed_SATCFe
        '
        Me.ed_SATCFe.Enabled = False
        Me.ed_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ed_SATCFe.Location = New System.Drawing.Point(5, 233)
        Me.ed_SATCFe.Name = "ed_SATCFe"
        Me.ed_SATCFe.Size = New System.Drawing.Size(476, 27)
        Me.ed_SATCFe.TabIndex = 102
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(5, 207)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(97, 19)
        Me.Label31.TabIndex = 103
        Me.Label31.Text = "Chave MFe"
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
        'lab_Modelo_Impressao
        '
        Me.lab_Modelo_Impressao.AutoSize = True
        Me.lab_Modelo_Impressao.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Modelo_Impressao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Modelo_Impressao.Location = New System.Drawing.Point(5, 11)
        Me.lab_Modelo_Impressao.Name = "lab_Modelo_Impressao"
        Me.lab_Modelo_Impressao.Size = New System.Drawing.Size(238, 19)
        Me.lab_Modelo_Impressao.TabIndex = 0
        Me.lab_Modelo_Impressao.Text = "Modelo Impressão MFE CF-e"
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
        'lab_Tipo_Emissao_SATCFe
        '
        Me.lab_Tipo_Emissao_SATCFe.AutoSize = True
        Me.lab_Tipo_Emissao_SATCFe.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Tipo_Emissao_SATCFe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Tipo_Emissao_SATCFe.Location = New System.Drawing.Point(5, 74)
        Me.lab_Tipo_Emissao_SATCFe.Name = "lab_Tipo_Emissao_SATCFe"
        Me.lab_Tipo_Emissao_SATCFe.Size = New System.Drawing.Size(196, 19)
        Me.lab_Tipo_Emissao_SATCFe.TabIndex = 3
        Me.lab_Tipo_Emissao_SATCFe.Text = "Tipo Emissão MFE CF-e"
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
        'frmTransmitirMFe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 324)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Name = "frmTransmitirMFe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmTransmitirMFe"
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents txt_Frete As TextBox
    Friend WithEvents Label39 As Label
    Friend WithEvents btn_Frete As Button
    Friend WithEvents lab_Modelo_Impressao As Label
    Friend WithEvents lbl_Frete As Label
    Friend WithEvents cmb_Modelo_Impressao As ComboBox
    Friend WithEvents lab_Tipo_Emissao_SATCFe As Label
    Friend WithEvents cmb_Tipo_Emissao_SATCFe As ComboBox
    Friend WithEvents ed_SATCFe As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents btn_Transmitir As Button
End Class
