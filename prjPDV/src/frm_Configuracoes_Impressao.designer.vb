<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Configuracoes_Impressao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Configuracoes_Impressao))
        Me.gb_Destino = New System.Windows.Forms.GroupBox()
        Me.X_Impressora = New System.Windows.Forms.RadioButton()
        Me.X_Video = New System.Windows.Forms.RadioButton()
        Me.gb_TipoImpressao = New System.Windows.Forms.GroupBox()
        Me.X_Matricial = New System.Windows.Forms.RadioButton()
        Me.X_Grafica = New System.Windows.Forms.RadioButton()
        Me.btn_Configurar = New System.Windows.Forms.Button()
        Me.btn_Imprimir = New System.Windows.Forms.Button()
        Me.btn_Fechar = New System.Windows.Forms.Button()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.gb_Destino.SuspendLayout()
        Me.gb_TipoImpressao.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb_Destino
        '
        Me.gb_Destino.Controls.Add(Me.X_Impressora)
        Me.gb_Destino.Controls.Add(Me.X_Video)
        Me.gb_Destino.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb_Destino.Location = New System.Drawing.Point(12, 10)
        Me.gb_Destino.Name = "gb_Destino"
        Me.gb_Destino.Size = New System.Drawing.Size(166, 65)
        Me.gb_Destino.TabIndex = 2
        Me.gb_Destino.TabStop = False
        Me.gb_Destino.Text = " Destino "
        '
        'X_Impressora
        '
        Me.X_Impressora.AutoSize = True
        Me.X_Impressora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Impressora.Location = New System.Drawing.Point(19, 41)
        Me.X_Impressora.Name = "X_Impressora"
        Me.X_Impressora.Size = New System.Drawing.Size(91, 17)
        Me.X_Impressora.TabIndex = 1
        Me.X_Impressora.Text = "Impressora"
        Me.X_Impressora.UseVisualStyleBackColor = True
        '
        'X_Video
        '
        Me.X_Video.AutoSize = True
        Me.X_Video.Checked = True
        Me.X_Video.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Video.Location = New System.Drawing.Point(19, 18)
        Me.X_Video.Name = "X_Video"
        Me.X_Video.Size = New System.Drawing.Size(56, 17)
        Me.X_Video.TabIndex = 0
        Me.X_Video.TabStop = True
        Me.X_Video.Text = "Video"
        Me.X_Video.UseVisualStyleBackColor = True
        '
        'gb_TipoImpressao
        '
        Me.gb_TipoImpressao.Controls.Add(Me.X_Matricial)
        Me.gb_TipoImpressao.Controls.Add(Me.X_Grafica)
        Me.gb_TipoImpressao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb_TipoImpressao.Location = New System.Drawing.Point(184, 10)
        Me.gb_TipoImpressao.Name = "gb_TipoImpressao"
        Me.gb_TipoImpressao.Size = New System.Drawing.Size(159, 65)
        Me.gb_TipoImpressao.TabIndex = 3
        Me.gb_TipoImpressao.TabStop = False
        Me.gb_TipoImpressao.Text = " Tipo de Impressão "
        '
        'X_Matricial
        '
        Me.X_Matricial.AutoSize = True
        Me.X_Matricial.Location = New System.Drawing.Point(24, 41)
        Me.X_Matricial.Name = "X_Matricial"
        Me.X_Matricial.Size = New System.Drawing.Size(74, 17)
        Me.X_Matricial.TabIndex = 1
        Me.X_Matricial.Text = "Matricial"
        Me.X_Matricial.UseVisualStyleBackColor = True
        '
        'X_Grafica
        '
        Me.X_Grafica.AutoSize = True
        Me.X_Grafica.Checked = True
        Me.X_Grafica.Location = New System.Drawing.Point(24, 18)
        Me.X_Grafica.Name = "X_Grafica"
        Me.X_Grafica.Size = New System.Drawing.Size(99, 17)
        Me.X_Grafica.TabIndex = 0
        Me.X_Grafica.TabStop = True
        Me.X_Grafica.Text = "Jato de Tinta"
        Me.X_Grafica.UseVisualStyleBackColor = True
        '
        'btn_Configurar
        '
        Me.btn_Configurar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Configurar.Location = New System.Drawing.Point(12, 81)
        Me.btn_Configurar.Name = "btn_Configurar"
        Me.btn_Configurar.Size = New System.Drawing.Size(107, 35)
        Me.btn_Configurar.TabIndex = 4
        Me.btn_Configurar.Text = "&Configurar"
        Me.btn_Configurar.UseVisualStyleBackColor = True
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Imprimir.Location = New System.Drawing.Point(125, 81)
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(107, 35)
        Me.btn_Imprimir.TabIndex = 0
        Me.btn_Imprimir.Text = "&Imprimir"
        Me.btn_Imprimir.UseVisualStyleBackColor = True
        '
        'btn_Fechar
        '
        Me.btn_Fechar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Fechar.Location = New System.Drawing.Point(238, 81)
        Me.btn_Fechar.Name = "btn_Fechar"
        Me.btn_Fechar.Size = New System.Drawing.Size(107, 35)
        Me.btn_Fechar.TabIndex = 1
        Me.btn_Fechar.Text = "&Fechar"
        Me.btn_Fechar.UseVisualStyleBackColor = True
        '
        'PrintDialog
        '
        Me.PrintDialog.UseEXDialog = True
        '
        'frm_Configuracoes_Impressao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 121)
        Me.Controls.Add(Me.btn_Fechar)
        Me.Controls.Add(Me.btn_Imprimir)
        Me.Controls.Add(Me.btn_Configurar)
        Me.Controls.Add(Me.gb_TipoImpressao)
        Me.Controls.Add(Me.gb_Destino)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Configuracoes_Impressao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "         GERENCIADOR DE IMPRESSÃO"
        Me.gb_Destino.ResumeLayout(False)
        Me.gb_Destino.PerformLayout()
        Me.gb_TipoImpressao.ResumeLayout(False)
        Me.gb_TipoImpressao.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gb_Destino As System.Windows.Forms.GroupBox
    Friend WithEvents gb_TipoImpressao As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Configurar As System.Windows.Forms.Button
    Friend WithEvents btn_Imprimir As System.Windows.Forms.Button
    Friend WithEvents btn_Fechar As System.Windows.Forms.Button
    Friend WithEvents X_Impressora As System.Windows.Forms.RadioButton
    Friend WithEvents X_Video As System.Windows.Forms.RadioButton
    Friend WithEvents X_Matricial As System.Windows.Forms.RadioButton
    Friend WithEvents X_Grafica As System.Windows.Forms.RadioButton
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
End Class
