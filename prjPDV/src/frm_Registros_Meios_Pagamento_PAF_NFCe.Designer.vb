<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Registros_Meios_Pagamento_PAF_NFCe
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
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.lab_Inicio = New System.Windows.Forms.Label()
        Me.lab_Final = New System.Windows.Forms.Label()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.pnl_Data = New System.Windows.Forms.Panel()
        Me.pnl_Rodape.SuspendLayout()
        Me.pnl_Data.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtInicial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtInicial.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtInicial.Location = New System.Drawing.Point(170, 12)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(150, 39)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Inicio
        '
        Me.lab_Inicio.BackColor = System.Drawing.Color.Transparent
        Me.lab_Inicio.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Inicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Inicio.Location = New System.Drawing.Point(3, 11)
        Me.lab_Inicio.Name = "lab_Inicio"
        Me.lab_Inicio.Size = New System.Drawing.Size(161, 41)
        Me.lab_Inicio.TabIndex = 6
        Me.lab_Inicio.Text = "DATA INICIAL"
        Me.lab_Inicio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lab_Final
        '
        Me.lab_Final.BackColor = System.Drawing.Color.Transparent
        Me.lab_Final.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Final.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Final.Location = New System.Drawing.Point(326, 11)
        Me.lab_Final.Name = "lab_Final"
        Me.lab_Final.Size = New System.Drawing.Size(140, 41)
        Me.lab_Final.TabIndex = 7
        Me.lab_Final.Text = "DATA FINAL"
        Me.lab_Final.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtFinal.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtFinal.Location = New System.Drawing.Point(471, 12)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(150, 39)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.Controls.Add(Me.btn_Cancelar)
        Me.pnl_Rodape.Controls.Add(Me.btn_Confirmar)
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 61)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(630, 60)
        Me.pnl_Rodape.TabIndex = 13
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(531, 13)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(90, 38)
        Me.btn_Cancelar.TabIndex = 9
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(427, 13)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 38)
        Me.btn_Confirmar.TabIndex = 8
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'pnl_Data
        '
        Me.pnl_Data.Controls.Add(Me.txt_DtInicial)
        Me.pnl_Data.Controls.Add(Me.lab_Inicio)
        Me.pnl_Data.Controls.Add(Me.lab_Final)
        Me.pnl_Data.Controls.Add(Me.txt_DtFinal)
        Me.pnl_Data.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Data.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Data.Name = "pnl_Data"
        Me.pnl_Data.Size = New System.Drawing.Size(630, 61)
        Me.pnl_Data.TabIndex = 12
        '
        'frm_Registros_Meios_Pagamento_PAF_NFCe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 134)
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Controls.Add(Me.pnl_Data)
        Me.Name = "frm_Registros_Meios_Pagamento_PAF_NFCe"
        Me.Text = "Registros de Meios de Pagamento PAF-NFCe"
        Me.pnl_Rodape.ResumeLayout(False)
        Me.pnl_Data.ResumeLayout(False)
        Me.pnl_Data.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txt_DtInicial As TextBox
    Friend WithEvents lab_Inicio As Label
    Friend WithEvents lab_Final As Label
    Friend WithEvents txt_DtFinal As TextBox
    Friend WithEvents pnl_Rodape As Panel
    Friend WithEvents btn_Cancelar As Button
    Friend WithEvents btn_Confirmar As Button
    Friend WithEvents pnl_Data As Panel
End Class
