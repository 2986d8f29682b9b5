<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NFCe_Gerenciamento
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
        Me.lbl_Periodo = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.lbl_Numero = New System.Windows.Forms.Label()
        Me.txt_NrDocumento_Inicial = New System.Windows.Forms.TextBox()
        Me.txt_NrDocumento_Final = New System.Windows.Forms.TextBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.btn_Email = New System.Windows.Forms.Button()
        Me.btn_Inutilizar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.btnTransmitirTodas = New System.Windows.Forms.Button()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Periodo
        '
        Me.lbl_Periodo.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Periodo.Name = "lbl_Periodo"
        Me.lbl_Periodo.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Periodo.TabIndex = 0
        Me.lbl_Periodo.Text = "Período:"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Location = New System.Drawing.Point(78, 12)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(90, 24)
        Me.txt_DtInicial.TabIndex = 1
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Location = New System.Drawing.Point(174, 12)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(90, 24)
        Me.txt_DtFinal.TabIndex = 2
        '
        'lbl_Numero
        '
        Me.lbl_Numero.Location = New System.Drawing.Point(270, 12)
        Me.lbl_Numero.Name = "lbl_Numero"
        Me.lbl_Numero.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Numero.TabIndex = 3
        Me.lbl_Numero.Text = "Número:"
        '
        'txt_NrDocumento_Inicial
        '
        Me.txt_NrDocumento_Inicial.Location = New System.Drawing.Point(336, 12)
        Me.txt_NrDocumento_Inicial.Name = "txt_NrDocumento_Inicial"
        Me.txt_NrDocumento_Inicial.Size = New System.Drawing.Size(80, 24)
        Me.txt_NrDocumento_Inicial.TabIndex = 4
        '
        'txt_NrDocumento_Final
        '
        Me.txt_NrDocumento_Final.Location = New System.Drawing.Point(422, 12)
        Me.txt_NrDocumento_Final.Name = "txt_NrDocumento_Final"
        Me.txt_NrDocumento_Final.Size = New System.Drawing.Size(80, 24)
        Me.txt_NrDocumento_Final.TabIndex = 5
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(12, 44)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Pesquisar.TabIndex = 6
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'btn_Email
        '
        Me.btn_Email.Location = New System.Drawing.Point(118, 44)
        Me.btn_Email.Name = "btn_Email"
        Me.btn_Email.Size = New System.Drawing.Size(100, 24)
        Me.btn_Email.TabIndex = 7
        Me.btn_Email.Text = "E-mail"
        '
        'btn_Inutilizar
        '
        Me.btn_Inutilizar.Location = New System.Drawing.Point(224, 44)
        Me.btn_Inutilizar.Name = "btn_Inutilizar"
        Me.btn_Inutilizar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Inutilizar.TabIndex = 8
        Me.btn_Inutilizar.Text = "Inutilizar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(330, 44)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 9
        Me.btn_Sair.Text = "Sair"
        '
        'btnTransmitirTodas
        '
        Me.btnTransmitirTodas.Location = New System.Drawing.Point(436, 44)
        Me.btnTransmitirTodas.Name = "btnTransmitirTodas"
        Me.btnTransmitirTodas.Size = New System.Drawing.Size(120, 24)
        Me.btnTransmitirTodas.TabIndex = 11
        Me.btnTransmitirTodas.Text = "Transmitir Todas"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(12, 76)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(860, 400)
        Me.dgv_Pesquisa.TabIndex = 10
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.ReadOnly = True
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frm_NFCe_Gerenciamento
        '
        Me.ClientSize = New System.Drawing.Size(884, 488)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.btnTransmitirTodas)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Inutilizar)
        Me.Controls.Add(Me.btn_Email)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_NrDocumento_Final)
        Me.Controls.Add(Me.txt_NrDocumento_Inicial)
        Me.Controls.Add(Me.lbl_Numero)
        Me.Controls.Add(Me.txt_DtFinal)
        Me.Controls.Add(Me.txt_DtInicial)
        Me.Controls.Add(Me.lbl_Periodo)
        Me.KeyPreview = True
        Me.Name = "frm_NFCe_Gerenciamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gerenciamento NFC-e"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Periodo As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Numero As System.Windows.Forms.Label
    Friend WithEvents txt_NrDocumento_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDocumento_Final As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents btn_Email As System.Windows.Forms.Button
    Friend WithEvents btn_Inutilizar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
    Friend WithEvents btnTransmitirTodas As System.Windows.Forms.Button
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
End Class
