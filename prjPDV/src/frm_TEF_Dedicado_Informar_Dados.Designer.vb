<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_TEF_Dedicado_Informar_Dados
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
        Me.txt_Informacao = New System.Windows.Forms.TextBox()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.lbl_Informacao = New System.Windows.Forms.Label()
        Me.pnl_Rodape.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Informacao
        '
        Me.txt_Informacao.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Informacao.Location = New System.Drawing.Point(14, 185)
        Me.txt_Informacao.Name = "txt_Informacao"
        Me.txt_Informacao.Size = New System.Drawing.Size(612, 33)
        Me.txt_Informacao.TabIndex = 1
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Rodape.Controls.Add(Me.lbl_Informacao)
        Me.pnl_Rodape.Controls.Add(Me.txt_Informacao)
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(642, 370)
        Me.pnl_Rodape.TabIndex = 13
        '
        'lbl_Informacao
        '
        Me.lbl_Informacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Informacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Informacao.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Informacao.ForeColor = System.Drawing.SystemColors.Window
        Me.lbl_Informacao.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Informacao.Name = "lbl_Informacao"
        Me.lbl_Informacao.Size = New System.Drawing.Size(640, 57)
        Me.lbl_Informacao.TabIndex = 16
        Me.lbl_Informacao.Text = "INFORMAÇÕES"
        Me.lbl_Informacao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm_TEF_Dedicado_Informar_Dados
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(642, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_TEF_Dedicado_Informar_Dados"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "INFORMAÇÕES"
        Me.pnl_Rodape.ResumeLayout(False)
        Me.pnl_Rodape.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txt_Informacao As TextBox
    Friend WithEvents pnl_Rodape As Panel
    Friend WithEvents lbl_Informacao As Label
End Class
