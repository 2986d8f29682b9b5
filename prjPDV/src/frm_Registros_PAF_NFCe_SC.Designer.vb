<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Registros_PAF_NFCe_SC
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
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Registros_PAF_NFCe_SC))
        Me.lab_Inicio = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lab_Final = New System.Windows.Forms.Label()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.rbDavEmitido = New System.Windows.Forms.RadioButton()
        Me.rbDavAberto = New System.Windows.Forms.RadioButton()
        Me.gbDav = New System.Windows.Forms.GroupBox()
        Me.pnl_Data = New System.Windows.Forms.Panel()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.gbDav.SuspendLayout()
        Me.pnl_Data.SuspendLayout()
        Me.pnl_Rodape.SuspendLayout()
        Me.SuspendLayout()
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
        'rbDavEmitido
        '
        Me.rbDavEmitido.AutoSize = True
        Me.rbDavEmitido.BackColor = System.Drawing.Color.Transparent
        Me.rbDavEmitido.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDavEmitido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.rbDavEmitido.Location = New System.Drawing.Point(14, 17)
        Me.rbDavEmitido.Name = "rbDavEmitido"
        Me.rbDavEmitido.Size = New System.Drawing.Size(76, 17)
        Me.rbDavEmitido.TabIndex = 10
        Me.rbDavEmitido.Text = "EMITIDOS"
        Me.rbDavEmitido.UseVisualStyleBackColor = False
        '
        'rbDavAberto
        '
        Me.rbDavAberto.AutoSize = True
        Me.rbDavAberto.BackColor = System.Drawing.Color.Transparent
        Me.rbDavAberto.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDavAberto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.rbDavAberto.Location = New System.Drawing.Point(129, 17)
        Me.rbDavAberto.Name = "rbDavAberto"
        Me.rbDavAberto.Size = New System.Drawing.Size(87, 17)
        Me.rbDavAberto.TabIndex = 11
        Me.rbDavAberto.Text = "EM ABERTO"
        Me.rbDavAberto.UseVisualStyleBackColor = False
        '
        'gbDav
        '
        Me.gbDav.Controls.Add(Me.rbDavEmitido)
        Me.gbDav.Controls.Add(Me.rbDavAberto)
        Me.gbDav.Location = New System.Drawing.Point(12, 7)
        Me.gbDav.Name = "gbDav"
        Me.gbDav.Size = New System.Drawing.Size(406, 43)
        Me.gbDav.TabIndex = 3
        Me.gbDav.TabStop = False
        Me.gbDav.Text = " Informações do DAV"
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
        Me.pnl_Data.Size = New System.Drawing.Size(631, 61)
        Me.pnl_Data.TabIndex = 10
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.Controls.Add(Me.gbDav)
        Me.pnl_Rodape.Controls.Add(Me.btn_Cancelar)
        Me.pnl_Rodape.Controls.Add(Me.btn_Confirmar)
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 61)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(631, 60)
        Me.pnl_Rodape.TabIndex = 11
        '
        'frm_Registros_PAF_NFCe_SC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(631, 121)
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Controls.Add(Me.pnl_Data)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Registros_PAF_NFCe_SC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "REGISTROS DAV PAF-NFCe SC"
        Me.gbDav.ResumeLayout(False)
        Me.gbDav.PerformLayout()
        Me.pnl_Data.ResumeLayout(False)
        Me.pnl_Data.PerformLayout()
        Me.pnl_Rodape.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lab_Inicio As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lab_Final As System.Windows.Forms.Label
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents rbDavEmitido As System.Windows.Forms.RadioButton
    Friend WithEvents rbDavAberto As System.Windows.Forms.RadioButton
    Friend WithEvents gbDav As System.Windows.Forms.GroupBox
    Friend WithEvents pnl_Data As System.Windows.Forms.Panel
    Friend WithEvents pnl_Rodape As System.Windows.Forms.Panel
End Class
