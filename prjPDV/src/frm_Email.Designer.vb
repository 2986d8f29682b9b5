<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Email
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Rementente = New System.Windows.Forms.TextBox()
        Me.lab_Destinatario = New System.Windows.Forms.Label()
        Me.txt_Destinatario = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Assunto = New System.Windows.Forms.TextBox()
        Me.lst_Anexos = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Mensagem = New System.Windows.Forms.TextBox()
        Me.btn_Enviar = New System.Windows.Forms.Button()
        Me.st_Principal = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.btn_Contatos = New System.Windows.Forms.Button()
        Me.btn_Anexo = New System.Windows.Forms.Button()
        Me.btn_Remover_Anexo = New System.Windows.Forms.Button()
        Me.btn_Copia_Oculta = New System.Windows.Forms.Button()
        Me.lab_Copia_Oculta = New System.Windows.Forms.Label()
        Me.txt_Copia_Oculta = New System.Windows.Forms.TextBox()
        Me.st_Principal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(57, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "De "
        '
        'txt_Rementente
        '
        Me.txt_Rementente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Rementente.Location = New System.Drawing.Point(102, 12)
        Me.txt_Rementente.Name = "txt_Rementente"
        Me.txt_Rementente.Size = New System.Drawing.Size(722, 21)
        Me.txt_Rementente.TabIndex = 0
        '
        'lab_Destinatario
        '
        Me.lab_Destinatario.AutoSize = True
        Me.lab_Destinatario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Destinatario.Location = New System.Drawing.Point(46, 39)
        Me.lab_Destinatario.Name = "lab_Destinatario"
        Me.lab_Destinatario.Size = New System.Drawing.Size(36, 13)
        Me.lab_Destinatario.TabIndex = 10
        Me.lab_Destinatario.Text = "Para "
        '
        'txt_Destinatario
        '
        Me.txt_Destinatario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Destinatario.Location = New System.Drawing.Point(102, 36)
        Me.txt_Destinatario.Name = "txt_Destinatario"
        Me.txt_Destinatario.Size = New System.Drawing.Size(696, 21)
        Me.txt_Destinatario.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(29, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Assunto"
        '
        'txt_Assunto
        '
        Me.txt_Assunto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Assunto.Location = New System.Drawing.Point(102, 60)
        Me.txt_Assunto.Name = "txt_Assunto"
        Me.txt_Assunto.Size = New System.Drawing.Size(722, 21)
        Me.txt_Assunto.TabIndex = 3
        '
        'lst_Anexos
        '
        Me.lst_Anexos.FormattingEnabled = True
        Me.lst_Anexos.Location = New System.Drawing.Point(102, 108)
        Me.lst_Anexos.Name = "lst_Anexos"
        Me.lst_Anexos.Size = New System.Drawing.Size(722, 160)
        Me.lst_Anexos.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(33, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Anexos"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 301)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Mensagem"
        '
        'txt_Mensagem
        '
        Me.txt_Mensagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mensagem.Location = New System.Drawing.Point(102, 298)
        Me.txt_Mensagem.Multiline = True
        Me.txt_Mensagem.Name = "txt_Mensagem"
        Me.txt_Mensagem.Size = New System.Drawing.Size(722, 120)
        Me.txt_Mensagem.TabIndex = 9
        '
        'btn_Enviar
        '
        Me.btn_Enviar.Location = New System.Drawing.Point(102, 421)
        Me.btn_Enviar.Name = "btn_Enviar"
        Me.btn_Enviar.Size = New System.Drawing.Size(75, 23)
        Me.btn_Enviar.TabIndex = 10
        Me.btn_Enviar.Text = "&Enviar Email"
        Me.btn_Enviar.UseVisualStyleBackColor = True
        '
        'st_Principal
        '
        Me.st_Principal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.st_Principal.Location = New System.Drawing.Point(0, 448)
        Me.st_Principal.Name = "st_Principal"
        Me.st_Principal.Size = New System.Drawing.Size(836, 22)
        Me.st_Principal.TabIndex = 12
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(300, 17)
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Location = New System.Drawing.Point(183, 421)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancelar.TabIndex = 11
        Me.btn_Cancelar.Text = "&Cancelar"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'btn_Contatos
        '
        Me.btn_Contatos.Location = New System.Drawing.Point(799, 35)
        Me.btn_Contatos.Name = "btn_Contatos"
        Me.btn_Contatos.Size = New System.Drawing.Size(25, 23)
        Me.btn_Contatos.TabIndex = 2
        Me.btn_Contatos.Text = "..."
        Me.btn_Contatos.UseVisualStyleBackColor = True
        '
        'btn_Anexo
        '
        Me.btn_Anexo.Location = New System.Drawing.Point(102, 271)
        Me.btn_Anexo.Name = "btn_Anexo"
        Me.btn_Anexo.Size = New System.Drawing.Size(75, 23)
        Me.btn_Anexo.TabIndex = 7
        Me.btn_Anexo.Text = "&Novo Anexo"
        Me.btn_Anexo.UseVisualStyleBackColor = True
        '
        'btn_Remover_Anexo
        '
        Me.btn_Remover_Anexo.Location = New System.Drawing.Point(183, 271)
        Me.btn_Remover_Anexo.Name = "btn_Remover_Anexo"
        Me.btn_Remover_Anexo.Size = New System.Drawing.Size(102, 23)
        Me.btn_Remover_Anexo.TabIndex = 8
        Me.btn_Remover_Anexo.Text = "&Remover Anexo"
        Me.btn_Remover_Anexo.UseVisualStyleBackColor = True
        '
        'btn_Copia_Oculta
        '
        Me.btn_Copia_Oculta.Location = New System.Drawing.Point(799, 83)
        Me.btn_Copia_Oculta.Name = "btn_Copia_Oculta"
        Me.btn_Copia_Oculta.Size = New System.Drawing.Size(25, 23)
        Me.btn_Copia_Oculta.TabIndex = 5
        Me.btn_Copia_Oculta.Text = "..."
        Me.btn_Copia_Oculta.UseVisualStyleBackColor = True
        '
        'lab_Copia_Oculta
        '
        Me.lab_Copia_Oculta.AutoSize = True
        Me.lab_Copia_Oculta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Copia_Oculta.Location = New System.Drawing.Point(54, 87)
        Me.lab_Copia_Oculta.Name = "lab_Copia_Oculta"
        Me.lab_Copia_Oculta.Size = New System.Drawing.Size(28, 13)
        Me.lab_Copia_Oculta.TabIndex = 19
        Me.lab_Copia_Oculta.Text = "CCo"
        '
        'txt_Copia_Oculta
        '
        Me.txt_Copia_Oculta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Copia_Oculta.Location = New System.Drawing.Point(102, 84)
        Me.txt_Copia_Oculta.Name = "txt_Copia_Oculta"
        Me.txt_Copia_Oculta.Size = New System.Drawing.Size(696, 21)
        Me.txt_Copia_Oculta.TabIndex = 4
        '
        'frm_Email
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 470)
        Me.Controls.Add(Me.btn_Copia_Oculta)
        Me.Controls.Add(Me.lab_Copia_Oculta)
        Me.Controls.Add(Me.txt_Copia_Oculta)
        Me.Controls.Add(Me.btn_Remover_Anexo)
        Me.Controls.Add(Me.btn_Anexo)
        Me.Controls.Add(Me.btn_Contatos)
        Me.Controls.Add(Me.btn_Cancelar)
        Me.Controls.Add(Me.st_Principal)
        Me.Controls.Add(Me.btn_Enviar)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_Mensagem)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lst_Anexos)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_Assunto)
        Me.Controls.Add(Me.lab_Destinatario)
        Me.Controls.Add(Me.txt_Destinatario)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_Rementente)
        Me.MaximizeBox = False
        Me.Name = "frm_Email"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Envio de Email"
        Me.st_Principal.ResumeLayout(False)
        Me.st_Principal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Rementente As System.Windows.Forms.TextBox
    Friend WithEvents lab_Destinatario As System.Windows.Forms.Label
    Friend WithEvents txt_Destinatario As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Assunto As System.Windows.Forms.TextBox
    Friend WithEvents lst_Anexos As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Mensagem As System.Windows.Forms.TextBox
    Friend WithEvents btn_Enviar As System.Windows.Forms.Button
    Friend WithEvents st_Principal As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents btn_Contatos As System.Windows.Forms.Button
    Friend WithEvents btn_Anexo As System.Windows.Forms.Button
    Friend WithEvents btn_Remover_Anexo As System.Windows.Forms.Button
    Friend WithEvents btn_Copia_Oculta As System.Windows.Forms.Button
    Friend WithEvents lab_Copia_Oculta As System.Windows.Forms.Label
    Friend WithEvents txt_Copia_Oculta As System.Windows.Forms.TextBox
End Class
