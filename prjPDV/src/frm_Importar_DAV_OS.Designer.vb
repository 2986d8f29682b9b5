<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Importar_DAV_OS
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_DAV_OS))
    Me.lbl_Valor = New System.Windows.Forms.Label()
    Me.txt_Codigo = New System.Windows.Forms.TextBox()
    Me.btn_Confirmar = New System.Windows.Forms.Button()
    Me.btn_Cancelar = New System.Windows.Forms.Button()
    Me.X_ImprimirDAV = New System.Windows.Forms.CheckBox()
    Me.btn_Pesquisa = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'lbl_Valor
    '
    Me.lbl_Valor.AutoSize = True
    Me.lbl_Valor.BackColor = System.Drawing.Color.Transparent
    Me.lbl_Valor.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_Valor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
    Me.lbl_Valor.Location = New System.Drawing.Point(14, 20)
    Me.lbl_Valor.Name = "lbl_Valor"
    Me.lbl_Valor.Size = New System.Drawing.Size(363, 25)
    Me.lbl_Valor.TabIndex = 37
    Me.lbl_Valor.Text = "INFORME O CÓDIGO DO DAV-OS:"
    '
    'txt_Codigo
    '
    Me.txt_Codigo.BackColor = System.Drawing.Color.White
    Me.txt_Codigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txt_Codigo.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold)
    Me.txt_Codigo.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txt_Codigo.Location = New System.Drawing.Point(492, 12)
    Me.txt_Codigo.Name = "txt_Codigo"
    Me.txt_Codigo.Size = New System.Drawing.Size(195, 40)
    Me.txt_Codigo.TabIndex = 1
    Me.txt_Codigo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'btn_Confirmar
    '
    Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
    Me.btn_Confirmar.Location = New System.Drawing.Point(409, 80)
    Me.btn_Confirmar.Name = "btn_Confirmar"
    Me.btn_Confirmar.Size = New System.Drawing.Size(170, 77)
    Me.btn_Confirmar.TabIndex = 2
    Me.btn_Confirmar.Text = "&CONFIRMAR"
    Me.btn_Confirmar.UseVisualStyleBackColor = True
    '
    'btn_Cancelar
    '
    Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
    Me.btn_Cancelar.Location = New System.Drawing.Point(585, 80)
    Me.btn_Cancelar.Name = "btn_Cancelar"
    Me.btn_Cancelar.Size = New System.Drawing.Size(150, 77)
    Me.btn_Cancelar.TabIndex = 3
    Me.btn_Cancelar.Text = "CANCELA&R"
    Me.btn_Cancelar.UseVisualStyleBackColor = True
    '
    'X_ImprimirDAV
    '
    Me.X_ImprimirDAV.AutoSize = True
    Me.X_ImprimirDAV.BackColor = System.Drawing.Color.Transparent
    Me.X_ImprimirDAV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
    Me.X_ImprimirDAV.Location = New System.Drawing.Point(492, 180)
    Me.X_ImprimirDAV.Name = "X_ImprimirDAV"
    Me.X_ImprimirDAV.Size = New System.Drawing.Size(177, 17)
    Me.X_ImprimirDAV.TabIndex = 4
    Me.X_ImprimirDAV.Text = "SOMENTE IMPRIMIR DAV-OS"
    Me.X_ImprimirDAV.UseVisualStyleBackColor = False
    '
    'btn_Pesquisa
    '
    Me.btn_Pesquisa.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btn_Pesquisa.Location = New System.Drawing.Point(690, 12)
    Me.btn_Pesquisa.Name = "btn_Pesquisa"
    Me.btn_Pesquisa.Size = New System.Drawing.Size(45, 40)
    Me.btn_Pesquisa.TabIndex = 5
    Me.btn_Pesquisa.Text = "..."
    Me.btn_Pesquisa.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btn_Pesquisa.UseVisualStyleBackColor = True
    '
    'frm_Importar_DAV_OS
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.ClientSize = New System.Drawing.Size(740, 215)
    Me.Controls.Add(Me.btn_Pesquisa)
    Me.Controls.Add(Me.X_ImprimirDAV)
    Me.Controls.Add(Me.btn_Cancelar)
    Me.Controls.Add(Me.btn_Confirmar)
    Me.Controls.Add(Me.lbl_Valor)
    Me.Controls.Add(Me.txt_Codigo)
    Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frm_Importar_DAV_OS"
    Me.Text = "IMPORTAR DAV-OS - DOCUMENTO AUXILIAR DE VENDA"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lbl_Valor As System.Windows.Forms.Label
  Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
  Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
  Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
  Friend WithEvents X_ImprimirDAV As System.Windows.Forms.CheckBox
  Friend WithEvents btn_Pesquisa As System.Windows.Forms.Button
End Class
