<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Historico_Clientes_Resumido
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
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.lbl_Titulo_Titulos = New System.Windows.Forms.Label()
        Me.dgv_Titulos = New System.Windows.Forms.DataGridView()
        Me.lbl_Titulo_Vendas = New System.Windows.Forms.Label()
        Me.dgv_Vendas = New System.Windows.Forms.DataGridView()
        Me.btn_Sair = New System.Windows.Forms.Button()
        CType(Me.dgv_Titulos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv_Vendas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Titulo_Entidade
        '
        Me.lbl_Titulo_Entidade.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Titulo_Entidade.Name = "lbl_Titulo_Entidade"
        Me.lbl_Titulo_Entidade.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Titulo_Entidade.TabIndex = 0
        Me.lbl_Titulo_Entidade.Text = "Cliente:"
        '
        'txt_Entidade
        '
        Me.txt_Entidade.Location = New System.Drawing.Point(78, 12)
        Me.txt_Entidade.Name = "txt_Entidade"
        Me.txt_Entidade.Size = New System.Drawing.Size(80, 24)
        Me.txt_Entidade.TabIndex = 1
        '
        'btn_Entidade
        '
        Me.btn_Entidade.Location = New System.Drawing.Point(164, 12)
        Me.btn_Entidade.Name = "btn_Entidade"
        Me.btn_Entidade.Size = New System.Drawing.Size(30, 24)
        Me.btn_Entidade.TabIndex = 2
        Me.btn_Entidade.Text = "..."
        '
        'lbl_Entidade
        '
        Me.lbl_Entidade.Location = New System.Drawing.Point(200, 12)
        Me.lbl_Entidade.Name = "lbl_Entidade"
        Me.lbl_Entidade.Size = New System.Drawing.Size(300, 24)
        Me.lbl_Entidade.TabIndex = 3
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(506, 12)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Pesquisar.TabIndex = 4
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'lbl_Titulo_Titulos
        '
        Me.lbl_Titulo_Titulos.Location = New System.Drawing.Point(12, 44)
        Me.lbl_Titulo_Titulos.Name = "lbl_Titulo_Titulos"
        Me.lbl_Titulo_Titulos.Size = New System.Drawing.Size(200, 24)
        Me.lbl_Titulo_Titulos.TabIndex = 5
        Me.lbl_Titulo_Titulos.Text = "Títulos a Receber:"
        '
        'dgv_Titulos
        '
        Me.dgv_Titulos.Location = New System.Drawing.Point(12, 76)
        Me.dgv_Titulos.Name = "dgv_Titulos"
        Me.dgv_Titulos.Size = New System.Drawing.Size(700, 180)
        Me.dgv_Titulos.TabIndex = 6
        Me.dgv_Titulos.AllowUserToAddRows = False
        Me.dgv_Titulos.ReadOnly = True
        Me.dgv_Titulos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'lbl_Titulo_Vendas
        '
        Me.lbl_Titulo_Vendas.Location = New System.Drawing.Point(12, 264)
        Me.lbl_Titulo_Vendas.Name = "lbl_Titulo_Vendas"
        Me.lbl_Titulo_Vendas.Size = New System.Drawing.Size(200, 24)
        Me.lbl_Titulo_Vendas.TabIndex = 7
        Me.lbl_Titulo_Vendas.Text = "Vendas:"
        '
        'dgv_Vendas
        '
        Me.dgv_Vendas.Location = New System.Drawing.Point(12, 296)
        Me.dgv_Vendas.Name = "dgv_Vendas"
        Me.dgv_Vendas.Size = New System.Drawing.Size(700, 180)
        Me.dgv_Vendas.TabIndex = 8
        Me.dgv_Vendas.AllowUserToAddRows = False
        Me.dgv_Vendas.ReadOnly = True
        Me.dgv_Vendas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(12, 484)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 9
        Me.btn_Sair.Text = "Sair"
        '
        'frm_Historico_Clientes_Resumido
        '
        Me.ClientSize = New System.Drawing.Size(730, 520)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.dgv_Vendas)
        Me.Controls.Add(Me.lbl_Titulo_Vendas)
        Me.Controls.Add(Me.dgv_Titulos)
        Me.Controls.Add(Me.lbl_Titulo_Titulos)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.lbl_Entidade)
        Me.Controls.Add(Me.btn_Entidade)
        Me.Controls.Add(Me.txt_Entidade)
        Me.Controls.Add(Me.lbl_Titulo_Entidade)
        Me.KeyPreview = True
        Me.Name = "frm_Historico_Clientes_Resumido"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Histórico Resumido do Cliente"
        CType(Me.dgv_Titulos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Vendas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Titulo_Entidade As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents lbl_Titulo_Titulos As System.Windows.Forms.Label
    Friend WithEvents dgv_Titulos As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_Titulo_Vendas As System.Windows.Forms.Label
    Friend WithEvents dgv_Vendas As System.Windows.Forms.DataGridView
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
