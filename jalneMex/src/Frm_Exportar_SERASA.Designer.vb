<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Exportar_SERASA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Exportar_SERASA))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.btn_Importar_Retorno = New System.Windows.Forms.ToolStripButton()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.gb_Retorno = New System.Windows.Forms.GroupBox()
        Me.btn_ImportarRetorno = New System.Windows.Forms.Button()
        Me.btn_Retorno = New System.Windows.Forms.Button()
        Me.txt_CaminhoRetorno = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmb_Considerar_Gerados = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_TipoArquivo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_Movimento = New System.Windows.Forms.ComboBox()
        Me.Label555 = New System.Windows.Forms.Label()
        Me.cmb_Tipo_Movimento = New System.Windows.Forms.ComboBox()
        Me.Label685 = New System.Windows.Forms.Label()
        Me.btn_PesqArquivo = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.fbd_RetornoPEFIN = New System.Windows.Forms.FolderBrowserDialog()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.gb_Retorno.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar, Me.btn_Importar_Retorno})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(799, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Executar
        '
        Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
        Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Executar.Name = "btn_Executar"
        Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(300, 22)
        Me.ProgressBar.Visible = False
        '
        'btn_Importar_Retorno
        '
        Me.btn_Importar_Retorno.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Importar_Retorno.Image = CType(resources.GetObject("btn_Importar_Retorno.Image"), System.Drawing.Image)
        Me.btn_Importar_Retorno.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Importar_Retorno.Name = "btn_Importar_Retorno"
        Me.btn_Importar_Retorno.Size = New System.Drawing.Size(23, 22)
        Me.btn_Importar_Retorno.Text = "Importar Retorno PEFIN"
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.gb_Retorno)
        Me.Panel.Controls.Add(Me.cmb_Considerar_Gerados)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.cmb_TipoArquivo)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.cmb_Movimento)
        Me.Panel.Controls.Add(Me.Label555)
        Me.Panel.Controls.Add(Me.cmb_Tipo_Movimento)
        Me.Panel.Controls.Add(Me.Label685)
        Me.Panel.Controls.Add(Me.btn_PesqArquivo)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.txt_DtInicial)
        Me.Panel.Controls.Add(Me.txt_DtFinal)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.Label15)
        Me.Panel.Controls.Add(Me.Label14)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(799, 365)
        Me.Panel.TabIndex = 1
        '
        'gb_Retorno
        '
        Me.gb_Retorno.Controls.Add(Me.btn_ImportarRetorno)
        Me.gb_Retorno.Controls.Add(Me.btn_Retorno)
        Me.gb_Retorno.Controls.Add(Me.txt_CaminhoRetorno)
        Me.gb_Retorno.Controls.Add(Me.Label5)
        Me.gb_Retorno.Location = New System.Drawing.Point(3, 255)
        Me.gb_Retorno.Name = "gb_Retorno"
        Me.gb_Retorno.Size = New System.Drawing.Size(792, 100)
        Me.gb_Retorno.TabIndex = 246
        Me.gb_Retorno.TabStop = False
        Me.gb_Retorno.Text = "PEFIN Arquivo Retorno"
        '
        'btn_ImportarRetorno
        '
        Me.btn_ImportarRetorno.Location = New System.Drawing.Point(230, 56)
        Me.btn_ImportarRetorno.Name = "btn_ImportarRetorno"
        Me.btn_ImportarRetorno.Size = New System.Drawing.Size(151, 23)
        Me.btn_ImportarRetorno.TabIndex = 243
        Me.btn_ImportarRetorno.Text = "Importar Retorno"
        Me.btn_ImportarRetorno.UseVisualStyleBackColor = True
        '
        'btn_Retorno
        '
        Me.btn_Retorno.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Retorno.Location = New System.Drawing.Point(755, 28)
        Me.btn_Retorno.Name = "btn_Retorno"
        Me.btn_Retorno.Size = New System.Drawing.Size(25, 23)
        Me.btn_Retorno.TabIndex = 241
        Me.btn_Retorno.TabStop = False
        Me.btn_Retorno.Text = "..."
        Me.btn_Retorno.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Retorno.UseVisualStyleBackColor = True
        '
        'txt_CaminhoRetorno
        '
        Me.txt_CaminhoRetorno.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CaminhoRetorno.Location = New System.Drawing.Point(230, 29)
        Me.txt_CaminhoRetorno.Name = "txt_CaminhoRetorno"
        Me.txt_CaminhoRetorno.Size = New System.Drawing.Size(523, 21)
        Me.txt_CaminhoRetorno.TabIndex = 240
        Me.txt_CaminhoRetorno.Text = "c:\"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(89, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 13)
        Me.Label5.TabIndex = 242
        Me.Label5.Text = "Caminho do Arquivo"
        '
        'cmb_Considerar_Gerados
        '
        Me.cmb_Considerar_Gerados.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Considerar_Gerados.FormattingEnabled = True
        Me.cmb_Considerar_Gerados.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Considerar_Gerados.Location = New System.Drawing.Point(233, 215)
        Me.cmb_Considerar_Gerados.Name = "cmb_Considerar_Gerados"
        Me.cmb_Considerar_Gerados.Size = New System.Drawing.Size(86, 21)
        Me.cmb_Considerar_Gerados.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(17, 219)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(195, 13)
        Me.Label2.TabIndex = 245
        Me.Label2.Text = "Considerar Registros Já enviados"
        '
        'cmb_TipoArquivo
        '
        Me.cmb_TipoArquivo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_TipoArquivo.FormattingEnabled = True
        Me.cmb_TipoArquivo.Items.AddRange(New Object() {"SERASA-RELATO", "SERASA-PEFIN"})
        Me.cmb_TipoArquivo.Location = New System.Drawing.Point(233, 21)
        Me.cmb_TipoArquivo.Name = "cmb_TipoArquivo"
        Me.cmb_TipoArquivo.Size = New System.Drawing.Size(151, 21)
        Me.cmb_TipoArquivo.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(117, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 243
        Me.Label3.Text = "Tipo de Arquivo"
        '
        'cmb_Movimento
        '
        Me.cmb_Movimento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Movimento.FormattingEnabled = True
        Me.cmb_Movimento.Items.AddRange(New Object() {"DIÁRIO", "MENSAL", "SEMANAL", "QUINZENAL"})
        Me.cmb_Movimento.Location = New System.Drawing.Point(233, 167)
        Me.cmb_Movimento.Name = "cmb_Movimento"
        Me.cmb_Movimento.Size = New System.Drawing.Size(151, 21)
        Me.cmb_Movimento.TabIndex = 9
        '
        'Label555
        '
        Me.Label555.AutoSize = True
        Me.Label555.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label555.Location = New System.Drawing.Point(141, 171)
        Me.Label555.Name = "Label555"
        Me.Label555.Size = New System.Drawing.Size(71, 13)
        Me.Label555.TabIndex = 241
        Me.Label555.Text = "Movimento"
        '
        'cmb_Tipo_Movimento
        '
        Me.cmb_Tipo_Movimento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tipo_Movimento.FormattingEnabled = True
        Me.cmb_Tipo_Movimento.Items.AddRange(New Object() {"NORMAL", "CORREÇÃO", "CONCILIAÇÃO"})
        Me.cmb_Tipo_Movimento.Location = New System.Drawing.Point(233, 191)
        Me.cmb_Tipo_Movimento.Name = "cmb_Tipo_Movimento"
        Me.cmb_Tipo_Movimento.Size = New System.Drawing.Size(151, 21)
        Me.cmb_Tipo_Movimento.TabIndex = 10
        '
        'Label685
        '
        Me.Label685.AutoSize = True
        Me.Label685.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label685.Location = New System.Drawing.Point(97, 195)
        Me.Label685.Name = "Label685"
        Me.Label685.Size = New System.Drawing.Size(115, 13)
        Me.Label685.TabIndex = 240
        Me.Label685.Text = "Tipo de Movimento"
        '
        'btn_PesqArquivo
        '
        Me.btn_PesqArquivo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_PesqArquivo.Location = New System.Drawing.Point(758, 45)
        Me.btn_PesqArquivo.Name = "btn_PesqArquivo"
        Me.btn_PesqArquivo.Size = New System.Drawing.Size(25, 23)
        Me.btn_PesqArquivo.TabIndex = 2
        Me.btn_PesqArquivo.TabStop = False
        Me.btn_PesqArquivo.Text = "..."
        Me.btn_PesqArquivo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_PesqArquivo.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo
        '
        Me.txt_Caminho_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo.Location = New System.Drawing.Point(233, 46)
        Me.txt_Caminho_Arquivo.Name = "txt_Caminho_Arquivo"
        Me.txt_Caminho_Arquivo.Size = New System.Drawing.Size(523, 21)
        Me.txt_Caminho_Arquivo.TabIndex = 1
        Me.txt_Caminho_Arquivo.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(92, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho do Arquivo"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.Location = New System.Drawing.Point(233, 119)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtInicial.TabIndex = 7
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.Location = New System.Drawing.Point(233, 143)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtFinal.TabIndex = 8
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(325, 98)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 238
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(294, 93)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 6
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(180, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 237
        Me.Label4.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(233, 94)
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 5
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(325, 73)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 236
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(294, 69)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 4
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(156, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 235
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(233, 70)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 3
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(149, 147)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 234
        Me.Label15.Text = "Data Final"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(141, 123)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(71, 13)
        Me.Label14.TabIndex = 233
        Me.Label14.Text = "Data Inicial"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 390)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(799, 286)
        Me.TreeView.TabIndex = 10
        '
        'frm_Exportar_SERASA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(799, 676)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Exportar_SERASA"
        Me.Tag = "9"
        Me.Text = "Geração Arquivos SERASA (Relato/PEFIN)"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.gb_Retorno.ResumeLayout(False)
        Me.gb_Retorno.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents cmb_Movimento As System.Windows.Forms.ComboBox
    Friend WithEvents Label555 As System.Windows.Forms.Label
    Friend WithEvents cmb_Tipo_Movimento As System.Windows.Forms.ComboBox
    Friend WithEvents Label685 As System.Windows.Forms.Label
    Friend WithEvents btn_PesqArquivo As System.Windows.Forms.Button
    Friend WithEvents txt_Caminho_Arquivo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents cmb_TipoArquivo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_Considerar_Gerados As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btn_Importar_Retorno As ToolStripButton
    Friend WithEvents gb_Retorno As GroupBox
    Friend WithEvents btn_Retorno As Button
    Friend WithEvents txt_CaminhoRetorno As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents btn_ImportarRetorno As Button
    Friend WithEvents fbd_RetornoPEFIN As FolderBrowserDialog
End Class
