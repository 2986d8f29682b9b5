<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPesquisaPadraoPraticagem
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
        Me.lbl_Campo = New System.Windows.Forms.Label()
        Me.pnl_Campo = New System.Windows.Forms.Panel()
        Me.txt_Texto = New System.Windows.Forms.TextBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.btn_Selecionar = New System.Windows.Forms.Button()
        Me.pnl_Grid = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'lbl_Campo
        '
        Me.lbl_Campo.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Campo.Name = "lbl_Campo"
        Me.lbl_Campo.Size = New System.Drawing.Size(50, 24)
        Me.lbl_Campo.TabIndex = 0
        Me.lbl_Campo.Text = "Campo:"
        '
        'pnl_Campo
        '
        Me.pnl_Campo.Location = New System.Drawing.Point(68, 12)
        Me.pnl_Campo.Name = "pnl_Campo"
        Me.pnl_Campo.Size = New System.Drawing.Size(160, 24)
        Me.pnl_Campo.TabIndex = 1
        '
        'txt_Texto
        '
        Me.txt_Texto.Location = New System.Drawing.Point(234, 12)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(300, 24)
        Me.txt_Texto.TabIndex = 2
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(540, 12)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Pesquisar.TabIndex = 3
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'btn_Selecionar
        '
        Me.btn_Selecionar.Location = New System.Drawing.Point(646, 12)
        Me.btn_Selecionar.Name = "btn_Selecionar"
        Me.btn_Selecionar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Selecionar.TabIndex = 4
        Me.btn_Selecionar.Text = "Selecionar"
        '
        'pnl_Grid
        '
        Me.pnl_Grid.Location = New System.Drawing.Point(12, 44)
        Me.pnl_Grid.Name = "pnl_Grid"
        Me.pnl_Grid.Size = New System.Drawing.Size(760, 400)
        Me.pnl_Grid.TabIndex = 5
        '
        'frmPesquisaPadraoPraticagem
        '
        Me.ClientSize = New System.Drawing.Size(784, 456)
        Me.Controls.Add(Me.pnl_Grid)
        Me.Controls.Add(Me.btn_Selecionar)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_Texto)
        Me.Controls.Add(Me.pnl_Campo)
        Me.Controls.Add(Me.lbl_Campo)
        Me.KeyPreview = True
        Me.Name = "frmPesquisaPadraoPraticagem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Campo As System.Windows.Forms.Label
    Friend WithEvents pnl_Campo As System.Windows.Forms.Panel
    Friend WithEvents txt_Texto As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents btn_Selecionar As System.Windows.Forms.Button
    Friend WithEvents pnl_Grid As System.Windows.Forms.Panel
End Class
