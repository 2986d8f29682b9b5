<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Adiantamento_TEF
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Titulo_Entidade = New System.Windows.Forms.Label()
        Me.txt_Entidade = New System.Windows.Forms.TextBox()
        Me.btn_Entidade = New System.Windows.Forms.Button()
        Me.lbl_Entidade = New System.Windows.Forms.Label()
        Me.lbl_Titulo_Conta = New System.Windows.Forms.Label()
        Me.txt_Conta_Corrente = New System.Windows.Forms.TextBox()
        Me.btn_Conta_Corrente = New System.Windows.Forms.Button()
        Me.lbl_Conta_Corrente = New System.Windows.Forms.Label()
        Me.lbl_Titulo_Valor = New System.Windows.Forms.Label()
        Me.txt_Valor = New System.Windows.Forms.TextBox()
        Me.lbl_Titulo_Forma = New System.Windows.Forms.Label()
        Me.cmb_FormaPagamento = New System.Windows.Forms.ComboBox()
        Me.lbl_Titulo_Tipo = New System.Windows.Forms.Label()
        Me.txt_Totalizador = New System.Windows.Forms.TextBox()
        Me.lbl_Titulo_Rede = New System.Windows.Forms.Label()
        Me.cmb_Rede = New System.Windows.Forms.ComboBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_Titulo_Entidade
        '
        Me.lbl_Titulo_Entidade.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Titulo_Entidade.Name = "lbl_Titulo_Entidade"
        Me.lbl_Titulo_Entidade.Size = New System.Drawing.Size(110, 24)
        Me.lbl_Titulo_Entidade.TabIndex = 0
        Me.lbl_Titulo_Entidade.Text = "Cliente:"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Location = New System.Drawing.Point(128, 12)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(80, 24)
        Me.txt_Entidade.TabIndex = 1
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Location = New System.Drawing.Point(214, 12)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(30, 24)
        Me.btn_Entidade.TabIndex = 2
        Me.btn_Entidade.Text = "..."
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.Location = New System.Drawing.Point(250, 12)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Entidade.TabIndex = 3
        '
        'lbl_Titulo_Conta
        '
        Me.lbl_Titulo_Conta.Location = New System.Drawing.Point(12, 44)
        Me.lbl_Titulo_Conta.Name = "lbl_Titulo_Conta"
        Me.lbl_Titulo_Conta.Size = New System.Drawing.Size(110, 24)
        Me.lbl_Titulo_Conta.TabIndex = 4
        Me.lbl_Titulo_Conta.Text = "Conta Corrente:"
        '
        'txt_Conta_Corrente
        '
        Me.txt_Conta_Corrente.Location = New System.Drawing.Point(128, 44)
        Me.txt_Conta_Corrente.Name = "txt_Conta_Corrente"
        Me.txt_Conta_Corrente.Size = New System.Drawing.Size(80, 24)
        Me.txt_Conta_Corrente.TabIndex = 5
        '
        'btn_Conta_Corrente
        '
        Me.btn_Conta_Corrente.Location = New System.Drawing.Point(214, 44)
        Me.btn_Conta_Corrente.Name = "btn_Conta_Corrente"
        Me.btn_Conta_Corrente.Size = New System.Drawing.Size(30, 24)
        Me.btn_Conta_Corrente.TabIndex = 6
        Me.btn_Conta_Corrente.Text = "..."
        '
        'lbl_Conta_Corrente
        '
        Me.lbl_Conta_Corrente.Location = New System.Drawing.Point(250, 44)
        Me.lbl_Conta_Corrente.Name = "lbl_Conta_Corrente"
        Me.lbl_Conta_Corrente.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Conta_Corrente.TabIndex = 7
        '
        'lbl_Titulo_Valor
        '
        Me.lbl_Titulo_Valor.Location = New System.Drawing.Point(12, 76)
        Me.lbl_Titulo_Valor.Name = "lbl_Titulo_Valor"
        Me.lbl_Titulo_Valor.Size = New System.Drawing.Size(110, 24)
        Me.lbl_Titulo_Valor.TabIndex = 8
        Me.lbl_Titulo_Valor.Text = "Valor:"
        '
        'txt_Valor
        '
        Me.txt_Valor.Location = New System.Drawing.Point(128, 76)
        Me.txt_Valor.Name = "txt_Valor"
        Me.txt_Valor.Size = New System.Drawing.Size(120, 24)
        Me.txt_Valor.TabIndex = 9
        '
        'lbl_Titulo_Forma
        '
        Me.lbl_Titulo_Forma.Location = New System.Drawing.Point(12, 108)
        Me.lbl_Titulo_Forma.Name = "lbl_Titulo_Forma"
        Me.lbl_Titulo_Forma.Size = New System.Drawing.Size(110, 24)
        Me.lbl_Titulo_Forma.TabIndex = 10
        Me.lbl_Titulo_Forma.Text = "Forma Pagamento:"
        '
        'cmb_FormaPagamento
        '
        Me.cmb_FormaPagamento.Location = New System.Drawing.Point(128, 108)
        Me.cmb_FormaPagamento.Name = "cmb_FormaPagamento"
        Me.cmb_FormaPagamento.Size = New System.Drawing.Size(300, 24)
        Me.cmb_FormaPagamento.TabIndex = 11
        '
        'lbl_Titulo_Tipo
        '
        Me.lbl_Titulo_Tipo.Location = New System.Drawing.Point(12, 140)
        Me.lbl_Titulo_Tipo.Name = "lbl_Titulo_Tipo"
        Me.lbl_Titulo_Tipo.Size = New System.Drawing.Size(110, 24)
        Me.lbl_Titulo_Tipo.TabIndex = 12
        Me.lbl_Titulo_Tipo.Text = "Totalizador ECF:"
        '
        'txt_Totalizador
        '
        Me.txt_Totalizador.Location = New System.Drawing.Point(128, 140)
        Me.txt_Totalizador.Name = "txt_Totalizador"
        Me.txt_Totalizador.Size = New System.Drawing.Size(60, 24)
        Me.txt_Totalizador.TabIndex = 13
        '
        'lbl_Titulo_Rede
        '
        Me.lbl_Titulo_Rede.Location = New System.Drawing.Point(194, 140)
        Me.lbl_Titulo_Rede.Name = "lbl_Titulo_Rede"
        Me.lbl_Titulo_Rede.Size = New System.Drawing.Size(50, 24)
        Me.lbl_Titulo_Rede.TabIndex = 14
        Me.lbl_Titulo_Rede.Text = "Rede:"
        '
        'cmb_Rede
        '
        Me.cmb_Rede.Location = New System.Drawing.Point(250, 140)
        Me.cmb_Rede.Name = "cmb_Rede"
        Me.cmb_Rede.Size = New System.Drawing.Size(180, 24)
        Me.cmb_Rede.TabIndex = 15
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(12, 172)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Confirmar.TabIndex = 16
        Me.btn_Confirmar.Text = "Confirmar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 172)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 17
        Me.btn_Sair.Text = "Sair"
        '
        'frm_Adiantamento_TEF
        '
        Me.ClientSize = New System.Drawing.Size(560, 208)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.cmb_Rede)
        Me.Controls.Add(Me.lbl_Titulo_Rede)
        Me.Controls.Add(Me.txt_Totalizador)
        Me.Controls.Add(Me.lbl_Titulo_Tipo)
        Me.Controls.Add(Me.cmb_FormaPagamento)
        Me.Controls.Add(Me.lbl_Titulo_Forma)
        Me.Controls.Add(Me.txt_Valor)
        Me.Controls.Add(Me.lbl_Titulo_Valor)
        Me.Controls.Add(Me.lbl_Conta_Corrente)
        Me.Controls.Add(Me.btn_Conta_Corrente)
        Me.Controls.Add(Me.txt_Conta_Corrente)
        Me.Controls.Add(Me.lbl_Titulo_Conta)
        Me.Controls.Add(Me.lbl_Entidade)
        Me.Controls.Add(Me.btn_Entidade)
        Me.Controls.Add(Me.txt_Entidade)
        Me.Controls.Add(Me.lbl_Titulo_Entidade)
        Me.KeyPreview = True
        Me.Name = "frm_Adiantamento_TEF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Adiantamento TEF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Titulo_Entidade As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents lbl_Titulo_Conta As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Corrente As System.Windows.Forms.TextBox
    Friend WithEvents btn_Conta_Corrente As System.Windows.Forms.Button
    Friend WithEvents lbl_Conta_Corrente As System.Windows.Forms.Label
    Friend WithEvents lbl_Titulo_Valor As System.Windows.Forms.Label
    Friend WithEvents txt_Valor As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Titulo_Forma As System.Windows.Forms.Label
    Friend WithEvents cmb_FormaPagamento As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Titulo_Tipo As System.Windows.Forms.Label
    Friend WithEvents txt_Totalizador As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Titulo_Rede As System.Windows.Forms.Label
    Friend WithEvents cmb_Rede As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
