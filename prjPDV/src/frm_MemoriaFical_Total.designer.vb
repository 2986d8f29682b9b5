<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_MemoriaFical_Total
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_MemoriaFical_Total))
        Me.lbl_Inicio = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lbl_Final = New System.Windows.Forms.Label()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.X_Data = New System.Windows.Forms.RadioButton()
        Me.X_Reducao = New System.Windows.Forms.RadioButton()
        Me.X_GerarArquivo_Cotepe = New System.Windows.Forms.CheckBox()
        Me.X_GerarArquivo_CotepeMFD = New System.Windows.Forms.CheckBox()
        Me.X_GerarArquivo_CotepeTDM = New System.Windows.Forms.CheckBox()
        Me.X_Simplificada = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gb_Tipo_Arquivo = New System.Windows.Forms.GroupBox()
        Me.X_Completa = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.X_GerarArquivo = New System.Windows.Forms.RadioButton()
        Me.X_IMPRESSO = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gb_Tipo_Arquivo.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Inicio
        '
        Me.lbl_Inicio.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Inicio.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Inicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Inicio.Location = New System.Drawing.Point(9, 12)
        Me.lbl_Inicio.Name = "lbl_Inicio"
        Me.lbl_Inicio.Size = New System.Drawing.Size(196, 41)
        Me.lbl_Inicio.TabIndex = 6
        Me.lbl_Inicio.Text = "DATA INICIAL"
        Me.lbl_Inicio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtInicial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtInicial.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtInicial.Location = New System.Drawing.Point(215, 13)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(192, 39)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(215, 317)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 23)
        Me.btn_Confirmar.TabIndex = 3
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(319, 317)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(89, 23)
        Me.btn_Cancelar.TabIndex = 4
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'lbl_Final
        '
        Me.lbl_Final.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Final.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Final.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Final.Location = New System.Drawing.Point(23, 54)
        Me.lbl_Final.Name = "lbl_Final"
        Me.lbl_Final.Size = New System.Drawing.Size(182, 41)
        Me.lbl_Final.TabIndex = 7
        Me.lbl_Final.Text = "DATA FINAL"
        Me.lbl_Final.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtFinal.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtFinal.Location = New System.Drawing.Point(215, 55)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(192, 39)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'X_Data
        '
        Me.X_Data.AutoSize = True
        Me.X_Data.BackColor = System.Drawing.Color.Transparent
        Me.X_Data.Checked = True
        Me.X_Data.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Data.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Data.Location = New System.Drawing.Point(14, 20)
        Me.X_Data.Name = "X_Data"
        Me.X_Data.Size = New System.Drawing.Size(78, 17)
        Me.X_Data.TabIndex = 0
        Me.X_Data.TabStop = True
        Me.X_Data.Text = "POR DATA"
        Me.X_Data.UseVisualStyleBackColor = False
        '
        'X_Reducao
        '
        Me.X_Reducao.AutoSize = True
        Me.X_Reducao.BackColor = System.Drawing.Color.Transparent
        Me.X_Reducao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Reducao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Reducao.Location = New System.Drawing.Point(187, 20)
        Me.X_Reducao.Name = "X_Reducao"
        Me.X_Reducao.Size = New System.Drawing.Size(102, 17)
        Me.X_Reducao.TabIndex = 1
        Me.X_Reducao.Text = "POR REDUÇÃO"
        Me.X_Reducao.UseVisualStyleBackColor = False
        '
        'X_GerarArquivo_Cotepe
        '
        Me.X_GerarArquivo_Cotepe.AutoSize = True
        Me.X_GerarArquivo_Cotepe.BackColor = System.Drawing.Color.Transparent
        Me.X_GerarArquivo_Cotepe.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_GerarArquivo_Cotepe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_GerarArquivo_Cotepe.Location = New System.Drawing.Point(17, 21)
        Me.X_GerarArquivo_Cotepe.Name = "X_GerarArquivo_Cotepe"
        Me.X_GerarArquivo_Cotepe.Size = New System.Drawing.Size(312, 17)
        Me.X_GerarArquivo_Cotepe.TabIndex = 0
        Me.X_GerarArquivo_Cotepe.Text = "MEMÓRIA FISCAL COMPLETA ARQ. MF (COTEPE 17/04)"
        Me.X_GerarArquivo_Cotepe.UseVisualStyleBackColor = False
        '
        'X_GerarArquivo_CotepeMFD
        '
        Me.X_GerarArquivo_CotepeMFD.AutoSize = True
        Me.X_GerarArquivo_CotepeMFD.BackColor = System.Drawing.Color.Transparent
        Me.X_GerarArquivo_CotepeMFD.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_GerarArquivo_CotepeMFD.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_GerarArquivo_CotepeMFD.Location = New System.Drawing.Point(17, 44)
        Me.X_GerarArquivo_CotepeMFD.Name = "X_GerarArquivo_CotepeMFD"
        Me.X_GerarArquivo_CotepeMFD.Size = New System.Drawing.Size(320, 17)
        Me.X_GerarArquivo_CotepeMFD.TabIndex = 1
        Me.X_GerarArquivo_CotepeMFD.Text = "MEMÓRIA FISCAL COMPLETA ARQ. MFD (COTEPE 17/04)"
        Me.X_GerarArquivo_CotepeMFD.UseVisualStyleBackColor = False
        '
        'X_GerarArquivo_CotepeTDM
        '
        Me.X_GerarArquivo_CotepeTDM.AutoSize = True
        Me.X_GerarArquivo_CotepeTDM.BackColor = System.Drawing.Color.Transparent
        Me.X_GerarArquivo_CotepeTDM.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_GerarArquivo_CotepeTDM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_GerarArquivo_CotepeTDM.Location = New System.Drawing.Point(17, 66)
        Me.X_GerarArquivo_CotepeTDM.Name = "X_GerarArquivo_CotepeTDM"
        Me.X_GerarArquivo_CotepeTDM.Size = New System.Drawing.Size(320, 17)
        Me.X_GerarArquivo_CotepeTDM.TabIndex = 2
        Me.X_GerarArquivo_CotepeTDM.Text = "MEMÓRIA FISCAL COMPLETA ARQ. TDM (COTEPE 17/04)"
        Me.X_GerarArquivo_CotepeTDM.UseVisualStyleBackColor = False
        '
        'X_Simplificada
        '
        Me.X_Simplificada.AutoSize = True
        Me.X_Simplificada.BackColor = System.Drawing.Color.Transparent
        Me.X_Simplificada.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Simplificada.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Simplificada.Location = New System.Drawing.Point(187, 17)
        Me.X_Simplificada.Name = "X_Simplificada"
        Me.X_Simplificada.Size = New System.Drawing.Size(148, 17)
        Me.X_Simplificada.TabIndex = 1
        Me.X_Simplificada.Text = "LEITURA SIMPLIFICADA"
        Me.X_Simplificada.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.X_Completa)
        Me.GroupBox1.Controls.Add(Me.X_Simplificada)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 98)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(379, 40)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Tipo de Leitura "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.X_Reducao)
        Me.GroupBox2.Controls.Add(Me.X_Data)
        Me.GroupBox2.Location = New System.Drawing.Point(29, 141)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(379, 40)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Tipo de Filtro"
        '
        'gb_Tipo_Arquivo
        '
        Me.gb_Tipo_Arquivo.Controls.Add(Me.X_GerarArquivo_Cotepe)
        Me.gb_Tipo_Arquivo.Controls.Add(Me.X_GerarArquivo_CotepeMFD)
        Me.gb_Tipo_Arquivo.Controls.Add(Me.X_GerarArquivo_CotepeTDM)
        Me.gb_Tipo_Arquivo.Location = New System.Drawing.Point(28, 229)
        Me.gb_Tipo_Arquivo.Name = "gb_Tipo_Arquivo"
        Me.gb_Tipo_Arquivo.Size = New System.Drawing.Size(380, 85)
        Me.gb_Tipo_Arquivo.TabIndex = 2
        Me.gb_Tipo_Arquivo.TabStop = False
        Me.gb_Tipo_Arquivo.Text = "Tipo Memória Completa (MFD)"
        '
        'X_Completa
        '
        Me.X_Completa.AutoSize = True
        Me.X_Completa.BackColor = System.Drawing.Color.Transparent
        Me.X_Completa.Checked = True
        Me.X_Completa.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Completa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Completa.Location = New System.Drawing.Point(14, 17)
        Me.X_Completa.Name = "X_Completa"
        Me.X_Completa.Size = New System.Drawing.Size(130, 17)
        Me.X_Completa.TabIndex = 0
        Me.X_Completa.TabStop = True
        Me.X_Completa.Text = "LEITURA COMPLETA"
        Me.X_Completa.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.X_GerarArquivo)
        Me.GroupBox3.Controls.Add(Me.X_IMPRESSO)
        Me.GroupBox3.Location = New System.Drawing.Point(29, 186)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(379, 40)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Tipo de Saída"
        '
        'X_GerarArquivo
        '
        Me.X_GerarArquivo.AutoSize = True
        Me.X_GerarArquivo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.X_GerarArquivo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_GerarArquivo.Location = New System.Drawing.Point(187, 21)
        Me.X_GerarArquivo.Name = "X_GerarArquivo"
        Me.X_GerarArquivo.Size = New System.Drawing.Size(74, 17)
        Me.X_GerarArquivo.TabIndex = 1
        Me.X_GerarArquivo.Text = "ARQUIVO"
        Me.X_GerarArquivo.UseVisualStyleBackColor = True
        '
        'X_IMPRESSO
        '
        Me.X_IMPRESSO.AutoSize = True
        Me.X_IMPRESSO.Checked = True
        Me.X_IMPRESSO.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.X_IMPRESSO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_IMPRESSO.Location = New System.Drawing.Point(13, 21)
        Me.X_IMPRESSO.Name = "X_IMPRESSO"
        Me.X_IMPRESSO.Size = New System.Drawing.Size(79, 17)
        Me.X_IMPRESSO.TabIndex = 0
        Me.X_IMPRESSO.TabStop = True
        Me.X_IMPRESSO.Text = "IMPRESSO"
        Me.X_IMPRESSO.UseVisualStyleBackColor = True
        '
        'frm_MemoriaFical_Total
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(430, 341)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.gb_Tipo_Arquivo)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbl_Final)
        Me.Controls.Add(Me.txt_DtFinal)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.lbl_Inicio)
        Me.Controls.Add(Me.txt_DtInicial)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_MemoriaFical_Total"
        Me.Text = "LEITURA MEMÓRIA FISCAL TOTAL"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gb_Tipo_Arquivo.ResumeLayout(False)
        Me.gb_Tipo_Arquivo.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Inicio As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lbl_Final As System.Windows.Forms.Label
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents X_Data As System.Windows.Forms.RadioButton
    Friend WithEvents X_Reducao As System.Windows.Forms.RadioButton
    Friend WithEvents X_GerarArquivo_Cotepe As CheckBox
    Friend WithEvents X_GerarArquivo_CotepeMFD As CheckBox
    Friend WithEvents X_GerarArquivo_CotepeTDM As CheckBox
    Friend WithEvents X_Simplificada As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents gb_Tipo_Arquivo As GroupBox
    Friend WithEvents X_Completa As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents X_GerarArquivo As RadioButton
    Friend WithEvents X_IMPRESSO As RadioButton
End Class
