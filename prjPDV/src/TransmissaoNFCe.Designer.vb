<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransmissaoNFCe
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
        Me.pnl_OK = New System.Windows.Forms.Panel()
        Me.lblProduto = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblValorNFCe = New System.Windows.Forms.Label()
        Me.txtValorNFCe = New System.Windows.Forms.TextBox()
        Me.txtProduto = New System.Windows.Forms.TextBox()
        Me.btnProduto = New System.Windows.Forms.Button()
        Me.btnTransmitir = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblDataEmissao = New System.Windows.Forms.Label()
        Me.pnlCabecalho = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCliente = New System.Windows.Forms.Label()
        Me.pnl_OK.SuspendLayout()
        Me.pnlCabecalho.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_OK
        '
        Me.pnl_OK.Controls.Add(Me.lblProduto)
        Me.pnl_OK.Controls.Add(Me.btnCancelar)
        Me.pnl_OK.Controls.Add(Me.Label3)
        Me.pnl_OK.Controls.Add(Me.lblValorNFCe)
        Me.pnl_OK.Controls.Add(Me.txtValorNFCe)
        Me.pnl_OK.Controls.Add(Me.txtProduto)
        Me.pnl_OK.Controls.Add(Me.btnProduto)
        Me.pnl_OK.Controls.Add(Me.btnTransmitir)
        Me.pnl_OK.Location = New System.Drawing.Point(0, 64)
        Me.pnl_OK.Name = "pnl_OK"
        Me.pnl_OK.Size = New System.Drawing.Size(488, 229)
        Me.pnl_OK.TabIndex = 26
        '
        'lblProduto
        '
        Me.lblProduto.AutoSize = True
        Me.lblProduto.BackColor = System.Drawing.Color.Transparent
        Me.lblProduto.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblProduto.Location = New System.Drawing.Point(183, 37)
        Me.lblProduto.Name = "lblProduto"
        Me.lblProduto.Size = New System.Drawing.Size(118, 25)
        Me.lblProduto.TabIndex = 324
        Me.lblProduto.Text = "PRODUTO"
        '
        'btnCancelar
        '
        Me.btnCancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnCancelar.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancelar.Location = New System.Drawing.Point(240, 178)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(150, 37)
        Me.btnCancelar.TabIndex = 4
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(7, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 25)
        Me.Label3.TabIndex = 322
        Me.Label3.Text = "PRODUTO"
        '
        'lblValorNFCe
        '
        Me.lblValorNFCe.AutoSize = True
        Me.lblValorNFCe.BackColor = System.Drawing.Color.Transparent
        Me.lblValorNFCe.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorNFCe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblValorNFCe.Location = New System.Drawing.Point(7, 83)
        Me.lblValorNFCe.Name = "lblValorNFCe"
        Me.lblValorNFCe.Size = New System.Drawing.Size(180, 25)
        Me.lblValorNFCe.TabIndex = 321
        Me.lblValorNFCe.Text = "VALOR DA NFCE"
        '
        'txtValorNFCe
        '
        Me.txtValorNFCe.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtValorNFCe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValorNFCe.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorNFCe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtValorNFCe.Location = New System.Drawing.Point(11, 111)
        Me.txtValorNFCe.Name = "txtValorNFCe"
        Me.txtValorNFCe.Size = New System.Drawing.Size(221, 39)
        Me.txtValorNFCe.TabIndex = 2
        Me.txtValorNFCe.Text = "0,00"
        Me.txtValorNFCe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtProduto
        '
        Me.txtProduto.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProduto.Location = New System.Drawing.Point(12, 33)
        Me.txtProduto.Name = "txtProduto"
        Me.txtProduto.Size = New System.Drawing.Size(126, 33)
        Me.txtProduto.TabIndex = 1
        Me.txtProduto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnProduto
        '
        Me.btnProduto.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProduto.Location = New System.Drawing.Point(142, 33)
        Me.btnProduto.Name = "btnProduto"
        Me.btnProduto.Size = New System.Drawing.Size(40, 33)
        Me.btnProduto.TabIndex = 316
        Me.btnProduto.TabStop = False
        Me.btnProduto.Text = "..."
        Me.btnProduto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnProduto.UseVisualStyleBackColor = True
        '
        'btnTransmitir
        '
        Me.btnTransmitir.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnTransmitir.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTransmitir.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnTransmitir.Location = New System.Drawing.Point(69, 178)
        Me.btnTransmitir.Name = "btnTransmitir"
        Me.btnTransmitir.Size = New System.Drawing.Size(150, 37)
        Me.btnTransmitir.TabIndex = 3
        Me.btnTransmitir.Text = "Transmitir NFC-e"
        Me.btnTransmitir.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(8, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(147, 19)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "DATA EMISSÃO :"
        '
        'lblDataEmissao
        '
        Me.lblDataEmissao.AutoSize = True
        Me.lblDataEmissao.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDataEmissao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblDataEmissao.Location = New System.Drawing.Point(152, 41)
        Me.lblDataEmissao.Name = "lblDataEmissao"
        Me.lblDataEmissao.Size = New System.Drawing.Size(141, 19)
        Me.lblDataEmissao.TabIndex = 103
        Me.lblDataEmissao.Text = "DATA EMISSÃO "
        '
        'pnlCabecalho
        '
        Me.pnlCabecalho.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCabecalho.AutoSize = True
        Me.pnlCabecalho.BackColor = System.Drawing.Color.Transparent
        Me.pnlCabecalho.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCabecalho.Controls.Add(Me.Label1)
        Me.pnlCabecalho.Controls.Add(Me.lblCliente)
        Me.pnlCabecalho.Controls.Add(Me.Label13)
        Me.pnlCabecalho.Controls.Add(Me.lblDataEmissao)
        Me.pnlCabecalho.Location = New System.Drawing.Point(0, 0)
        Me.pnlCabecalho.Name = "pnlCabecalho"
        Me.pnlCabecalho.Size = New System.Drawing.Size(487, 62)
        Me.pnlCabecalho.TabIndex = 321
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 19)
        Me.Label1.TabIndex = 104
        Me.Label1.Text = "CLIENTE:"
        '
        'lblCliente
        '
        Me.lblCliente.AutoSize = True
        Me.lblCliente.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblCliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lblCliente.Location = New System.Drawing.Point(90, 8)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Size = New System.Drawing.Size(79, 19)
        Me.lblCliente.TabIndex = 105
        Me.lblCliente.Text = "CLIENTE"
        '
        'TransmissaoNFCe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 291)
        Me.Controls.Add(Me.pnlCabecalho)
        Me.Controls.Add(Me.pnl_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TransmissaoNFCe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TransmissaoNFCe"
        Me.pnl_OK.ResumeLayout(False)
        Me.pnl_OK.PerformLayout()
        Me.pnlCabecalho.ResumeLayout(False)
        Me.pnlCabecalho.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnl_OK As System.Windows.Forms.Panel
    Friend WithEvents btnTransmitir As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblDataEmissao As System.Windows.Forms.Label
    Friend WithEvents txtProduto As System.Windows.Forms.TextBox
    Friend WithEvents btnProduto As System.Windows.Forms.Button
    Friend WithEvents txtValorNFCe As System.Windows.Forms.TextBox
    Friend WithEvents pnlCabecalho As System.Windows.Forms.Panel
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblValorNFCe As System.Windows.Forms.Label
    Friend WithEvents lblProduto As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCliente As System.Windows.Forms.Label
End Class
