<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Importar_IE_SINTEGRA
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
        Dim DataGridViewCellStyle71 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle72 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle73 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle74 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle75 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle76 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_IE_SINTEGRA))
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Nr_CPFCNPJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Nr_IE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X_ATIVO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_COMENTARIO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.Btn_Executa_Download = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cmb_UF = New System.Windows.Forms.ComboBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.txt_out = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Fechar_Janela = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.bar_Menu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel)
        Me.Panel1.Controls.Add(Me.bar_Menu)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1534, 714)
        Me.Panel1.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.dgv_Pesquisa)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 143)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1534, 571)
        Me.Panel2.TabIndex = 13
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.DS_UF, Me.DS_CIDADE, Me.Nr_CPFCNPJ, Me.Nr_IE, Me.X_ATIVO, Me.DS_COMENTARIO})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 0)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(1534, 571)
        Me.dgv_Pesquisa.TabIndex = 1
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        DataGridViewCellStyle71.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomLeft
        Me.CD_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle71
        Me.CD_ENTIDADE.FillWeight = 80.0!
        Me.CD_ENTIDADE.HeaderText = "Código"
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.ReadOnly = True
        Me.CD_ENTIDADE.Width = 80
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        DataGridViewCellStyle72.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle72
        Me.DS_ENTIDADE.HeaderText = "Nome da Entidade"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        Me.DS_ENTIDADE.ReadOnly = True
        Me.DS_ENTIDADE.Width = 300
        '
        'DS_UF
        '
        Me.DS_UF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UF.DataPropertyName = "DS_UF"
        Me.DS_UF.HeaderText = "UF"
        Me.DS_UF.Name = "DS_UF"
        Me.DS_UF.Width = 50
        '
        'DS_CIDADE
        '
        Me.DS_CIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CIDADE.DataPropertyName = "DS_CIDADE"
        Me.DS_CIDADE.HeaderText = "Cidade"
        Me.DS_CIDADE.Name = "DS_CIDADE"
        Me.DS_CIDADE.Width = 150
        '
        'Nr_CPFCNPJ
        '
        Me.Nr_CPFCNPJ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Nr_CPFCNPJ.DataPropertyName = "NR_CPFCNPJ"
        DataGridViewCellStyle73.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Nr_CPFCNPJ.DefaultCellStyle = DataGridViewCellStyle73
        Me.Nr_CPFCNPJ.HeaderText = "CPF/CNPJ"
        Me.Nr_CPFCNPJ.Name = "Nr_CPFCNPJ"
        Me.Nr_CPFCNPJ.ReadOnly = True
        Me.Nr_CPFCNPJ.Width = 120
        '
        'Nr_IE
        '
        Me.Nr_IE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Nr_IE.DataPropertyName = "NR_IE"
        DataGridViewCellStyle74.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Nr_IE.DefaultCellStyle = DataGridViewCellStyle74
        Me.Nr_IE.HeaderText = "Inscrição Estadual"
        Me.Nr_IE.Name = "Nr_IE"
        Me.Nr_IE.ReadOnly = True
        Me.Nr_IE.Width = 120
        '
        'X_ATIVO
        '
        Me.X_ATIVO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_ATIVO.DataPropertyName = "X_ATIVO"
        DataGridViewCellStyle75.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.X_ATIVO.DefaultCellStyle = DataGridViewCellStyle75
        Me.X_ATIVO.HeaderText = "Situação"
        Me.X_ATIVO.Name = "X_ATIVO"
        Me.X_ATIVO.ReadOnly = True
        Me.X_ATIVO.Width = 60
        '
        'DS_COMENTARIO
        '
        Me.DS_COMENTARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_COMENTARIO.DataPropertyName = "DS_COMENTARIO"
        DataGridViewCellStyle76.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_COMENTARIO.DefaultCellStyle = DataGridViewCellStyle76
        Me.DS_COMENTARIO.HeaderText = "Observação"
        Me.DS_COMENTARIO.Name = "DS_COMENTARIO"
        Me.DS_COMENTARIO.ReadOnly = True
        '
        'Panel
        '
        Me.Panel.BackColor = System.Drawing.SystemColors.Control
        Me.Panel.Controls.Add(Me.Btn_Executa_Download)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.Label24)
        Me.Panel.Controls.Add(Me.cmb_UF)
        Me.Panel.Controls.Add(Me.btn_Pesquisar)
        Me.Panel.Controls.Add(Me.txt_out)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(1534, 118)
        Me.Panel.TabIndex = 12
        '
        'Btn_Executa_Download
        '
        Me.Btn_Executa_Download.Location = New System.Drawing.Point(169, 36)
        Me.Btn_Executa_Download.Name = "Btn_Executa_Download"
        Me.Btn_Executa_Download.Size = New System.Drawing.Size(162, 21)
        Me.Btn_Executa_Download.TabIndex = 271
        Me.Btn_Executa_Download.Text = "Iniciar download"
        Me.Btn_Executa_Download.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(56, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 270
        Me.Label2.Text = "Download arquivo"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(143, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(21, 13)
        Me.Label24.TabIndex = 267
        Me.Label24.Text = "UF"
        '
        'cmb_UF
        '
        Me.cmb_UF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_UF.FormattingEnabled = True
        Me.cmb_UF.Items.AddRange(New Object() {"BA", "GO", "MA", "MG", "MS", "PA", "PB", "PR", "RO", "RS", "SC", "SE"})
        Me.cmb_UF.Location = New System.Drawing.Point(170, 13)
        Me.cmb_UF.Name = "cmb_UF"
        Me.cmb_UF.Size = New System.Drawing.Size(161, 21)
        Me.cmb_UF.TabIndex = 0
        Me.cmb_UF.TabStop = False
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Pesquisar.Location = New System.Drawing.Point(568, 59)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(28, 21)
        Me.btn_Pesquisar.TabIndex = 10
        Me.btn_Pesquisar.TabStop = False
        Me.btn_Pesquisar.Text = "..."
        Me.btn_Pesquisar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Pesquisar.UseVisualStyleBackColor = True
        '
        'txt_out
        '
        Me.txt_out.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_out.Location = New System.Drawing.Point(170, 59)
        Me.txt_out.Name = "txt_out"
        Me.txt_out.Size = New System.Drawing.Size(395, 21)
        Me.txt_out.TabIndex = 9
        Me.txt_out.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(44, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho do Arquivo"
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Fechar_Janela, Me.ToolStripSeparator2, Me.ProgressBar})
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.MaximumSize = New System.Drawing.Size(4000, 40)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(1534, 25)
        Me.bar_Menu.TabIndex = 11
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        Me.btn_Ajuda.Text = "Ajuda"
        '
        'btn_Executar
        '
        Me.btn_Executar.AccessibleName = "Executar"
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Executar.Text = "Executar atualização dos registros"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Fechar_Janela
        '
        Me.btn_Fechar_Janela.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Fechar_Janela.Image = CType(resources.GetObject("btn_Fechar_Janela.Image"), System.Drawing.Image)
        Me.btn_Fechar_Janela.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Fechar_Janela.Name = "btn_Fechar_Janela"
        Me.btn_Fechar_Janela.Size = New System.Drawing.Size(23, 22)
        Me.btn_Fechar_Janela.Text = "Fechar janela"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(200, 22)
        '
        'frm_Importar_IE_SINTEGRA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1534, 714)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_IE_SINTEGRA"
        Me.RightToLeftLayout = True
        Me.Tag = "9"
        Me.Text = "Importar Dados IE - Sintegra"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cmb_UF As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents txt_out As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Fechar_Janela As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Btn_Executa_Download As System.Windows.Forms.Button
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Public WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents CD_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_UF As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_CIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nr_CPFCNPJ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nr_IE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X_ATIVO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_COMENTARIO As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
