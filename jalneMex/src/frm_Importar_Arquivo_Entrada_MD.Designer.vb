<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Importar_Arquivo_Entrada_MD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Arquivo_Entrada_MD))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.btn_Pesq_ArquivoNF = New System.Windows.Forms.Button()
        Me.txt_Caminho_Notas_Fiscais = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbl_Natureza = New System.Windows.Forms.Label()
        Me.btn_Natureza = New System.Windows.Forms.Button()
        Me.txt_Natureza = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gb_Materiais = New System.Windows.Forms.GroupBox()
        Me.txt_Unidade = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btn_Unidade = New System.Windows.Forms.Button()
        Me.lbl_Unidade = New System.Windows.Forms.Label()
        Me.txt_Tipo_Item = New System.Windows.Forms.TextBox()
        Me.lbl_Tipo_Item = New System.Windows.Forms.Label()
        Me.btn_Tipo_Item = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txt_SubGrupo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_SubGrupo = New System.Windows.Forms.Button()
        Me.lbl_SubGrupo = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ckd_Opcoes = New System.Windows.Forms.CheckedListBox()
        Me.lbl_Empresa = New System.Windows.Forms.Label()
        Me.btn_Empresa = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Pesq_Arquivo_Material = New System.Windows.Forms.Button()
        Me.txt_Caminho_Arquivo_Materiais = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.bar_Menu.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gb_Materiais.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.ProgressBar})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(726, 25)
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
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.btn_Pesq_ArquivoNF)
        Me.Panel.Controls.Add(Me.txt_Caminho_Notas_Fiscais)
        Me.Panel.Controls.Add(Me.Label8)
        Me.Panel.Controls.Add(Me.GroupBox2)
        Me.Panel.Controls.Add(Me.gb_Materiais)
        Me.Panel.Controls.Add(Me.Label7)
        Me.Panel.Controls.Add(Me.ckd_Opcoes)
        Me.Panel.Controls.Add(Me.lbl_Empresa)
        Me.Panel.Controls.Add(Me.btn_Empresa)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.txt_Empresa)
        Me.Panel.Controls.Add(Me.Label5)
        Me.Panel.Controls.Add(Me.txt_Filial)
        Me.Panel.Controls.Add(Me.btn_Filial)
        Me.Panel.Controls.Add(Me.lbl_Filial)
        Me.Panel.Controls.Add(Me.btn_Pesq_Arquivo_Material)
        Me.Panel.Controls.Add(Me.txt_Caminho_Arquivo_Materiais)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel.Location = New System.Drawing.Point(0, 25)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(726, 323)
        Me.Panel.TabIndex = 0
        '
        'btn_Pesq_ArquivoNF
        '
        Me.btn_Pesq_ArquivoNF.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Pesq_ArquivoNF.Location = New System.Drawing.Point(668, 73)
        Me.btn_Pesq_ArquivoNF.Name = "btn_Pesq_ArquivoNF"
        Me.btn_Pesq_ArquivoNF.Size = New System.Drawing.Size(25, 23)
        Me.btn_Pesq_ArquivoNF.TabIndex = 7
        Me.btn_Pesq_ArquivoNF.TabStop = False
        Me.btn_Pesq_ArquivoNF.Text = "..."
        Me.btn_Pesq_ArquivoNF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Pesq_ArquivoNF.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Notas_Fiscais
        '
        Me.txt_Caminho_Notas_Fiscais.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Notas_Fiscais.Location = New System.Drawing.Point(214, 74)
        Me.txt_Caminho_Notas_Fiscais.Name = "txt_Caminho_Notas_Fiscais"
        Me.txt_Caminho_Notas_Fiscais.Size = New System.Drawing.Size(454, 21)
        Me.txt_Caminho_Notas_Fiscais.TabIndex = 6
        Me.txt_Caminho_Notas_Fiscais.Text = "c:\"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(13, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(180, 13)
        Me.Label8.TabIndex = 282
        Me.Label8.Text = "Caminho Notas-Fiscais Entrada"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbl_Natureza)
        Me.GroupBox2.Controls.Add(Me.btn_Natureza)
        Me.GroupBox2.Controls.Add(Me.txt_Natureza)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(75, 244)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(618, 63)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Notas-Fiscais Entrada"
        '
        'lbl_Natureza
        '
        Me.lbl_Natureza.AutoSize = True
        Me.lbl_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Natureza.Location = New System.Drawing.Point(227, 24)
        Me.lbl_Natureza.Name = "lbl_Natureza"
        Me.lbl_Natureza.Size = New System.Drawing.Size(66, 13)
        Me.lbl_Natureza.TabIndex = 261
        Me.lbl_Natureza.Text = "NATUREZA"
        '
        'btn_Natureza
        '
        Me.btn_Natureza.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Natureza.Location = New System.Drawing.Point(199, 19)
        Me.btn_Natureza.Name = "btn_Natureza"
        Me.btn_Natureza.Size = New System.Drawing.Size(25, 23)
        Me.btn_Natureza.TabIndex = 5
        Me.btn_Natureza.Text = "..."
        Me.btn_Natureza.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Natureza.UseVisualStyleBackColor = True
        '
        'txt_Natureza
        '
        Me.txt_Natureza.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Natureza.Location = New System.Drawing.Point(139, 20)
        Me.txt_Natureza.MaxLength = 6
        Me.txt_Natureza.Name = "txt_Natureza"
        Me.txt_Natureza.Size = New System.Drawing.Size(60, 21)
        Me.txt_Natureza.TabIndex = 4
        Me.txt_Natureza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(60, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 260
        Me.Label3.Text = "Natureza"
        '
        'gb_Materiais
        '
        Me.gb_Materiais.Controls.Add(Me.txt_Unidade)
        Me.gb_Materiais.Controls.Add(Me.Label9)
        Me.gb_Materiais.Controls.Add(Me.btn_Unidade)
        Me.gb_Materiais.Controls.Add(Me.lbl_Unidade)
        Me.gb_Materiais.Controls.Add(Me.txt_Tipo_Item)
        Me.gb_Materiais.Controls.Add(Me.lbl_Tipo_Item)
        Me.gb_Materiais.Controls.Add(Me.btn_Tipo_Item)
        Me.gb_Materiais.Controls.Add(Me.Label12)
        Me.gb_Materiais.Controls.Add(Me.txt_SubGrupo)
        Me.gb_Materiais.Controls.Add(Me.Label2)
        Me.gb_Materiais.Controls.Add(Me.btn_SubGrupo)
        Me.gb_Materiais.Controls.Add(Me.lbl_SubGrupo)
        Me.gb_Materiais.Location = New System.Drawing.Point(75, 139)
        Me.gb_Materiais.Name = "gb_Materiais"
        Me.gb_Materiais.Size = New System.Drawing.Size(618, 101)
        Me.gb_Materiais.TabIndex = 9
        Me.gb_Materiais.TabStop = False
        Me.gb_Materiais.Text = "Materiais"
        '
        'txt_Unidade
        '
        Me.txt_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Unidade.Location = New System.Drawing.Point(140, 65)
        Me.txt_Unidade.MaxLength = 9
        Me.txt_Unidade.Name = "txt_Unidade"
        Me.txt_Unidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Unidade.TabIndex = 282
        Me.txt_Unidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(68, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 13)
        Me.Label9.TabIndex = 284
        Me.Label9.Text = "Unidade"
        '
        'btn_Unidade
        '
        Me.btn_Unidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Unidade.Location = New System.Drawing.Point(200, 64)
        Me.btn_Unidade.Name = "btn_Unidade"
        Me.btn_Unidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Unidade.TabIndex = 283
        Me.btn_Unidade.Text = "..."
        Me.btn_Unidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Unidade.UseVisualStyleBackColor = True
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.Location = New System.Drawing.Point(228, 69)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 285
        Me.lbl_Unidade.Text = "UNIDADE"
        '
        'txt_Tipo_Item
        '
        Me.txt_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Item.Location = New System.Drawing.Point(140, 43)
        Me.txt_Tipo_Item.MaxLength = 9
        Me.txt_Tipo_Item.Name = "txt_Tipo_Item"
        Me.txt_Tipo_Item.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Item.TabIndex = 274
        Me.txt_Tipo_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tipo_Item
        '
        Me.lbl_Tipo_Item.AutoSize = True
        Me.lbl_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Item.Location = New System.Drawing.Point(228, 47)
        Me.lbl_Tipo_Item.Name = "lbl_Tipo_Item"
        Me.lbl_Tipo_Item.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Tipo_Item.TabIndex = 279
        Me.lbl_Tipo_Item.Text = "TIPO ITEM"
        '
        'btn_Tipo_Item
        '
        Me.btn_Tipo_Item.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Item.Location = New System.Drawing.Point(200, 42)
        Me.btn_Tipo_Item.Name = "btn_Tipo_Item"
        Me.btn_Tipo_Item.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Item.TabIndex = 275
        Me.btn_Tipo_Item.Text = "..."
        Me.btn_Tipo_Item.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Item.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(59, 47)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 13)
        Me.Label12.TabIndex = 278
        Me.Label12.Text = "Tipo Item"
        '
        'txt_SubGrupo
        '
        Me.txt_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SubGrupo.Location = New System.Drawing.Point(140, 20)
        Me.txt_SubGrupo.MaxLength = 9
        Me.txt_SubGrupo.Name = "txt_SubGrupo"
        Me.txt_SubGrupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_SubGrupo.TabIndex = 0
        Me.txt_SubGrupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(59, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 268
        Me.Label2.Text = "SubGrupo"
        '
        'btn_SubGrupo
        '
        Me.btn_SubGrupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SubGrupo.Location = New System.Drawing.Point(200, 19)
        Me.btn_SubGrupo.Name = "btn_SubGrupo"
        Me.btn_SubGrupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_SubGrupo.TabIndex = 1
        Me.btn_SubGrupo.Text = "..."
        Me.btn_SubGrupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_SubGrupo.UseVisualStyleBackColor = True
        '
        'lbl_SubGrupo
        '
        Me.lbl_SubGrupo.AutoSize = True
        Me.lbl_SubGrupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SubGrupo.Location = New System.Drawing.Point(228, 24)
        Me.lbl_SubGrupo.Name = "lbl_SubGrupo"
        Me.lbl_SubGrupo.Size = New System.Drawing.Size(68, 13)
        Me.lbl_SubGrupo.TabIndex = 269
        Me.lbl_SubGrupo.Text = "SUBGRUPO"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(58, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(135, 13)
        Me.Label7.TabIndex = 277
        Me.Label7.Text = "Opções de Importação"
        '
        'ckd_Opcoes
        '
        Me.ckd_Opcoes.CheckOnClick = True
        Me.ckd_Opcoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckd_Opcoes.FormattingEnabled = True
        Me.ckd_Opcoes.Items.AddRange(New Object() {"Materiais", "Notas-Fiscais de Entrada"})
        Me.ckd_Opcoes.Location = New System.Drawing.Point(214, 98)
        Me.ckd_Opcoes.Name = "ckd_Opcoes"
        Me.ckd_Opcoes.Size = New System.Drawing.Size(168, 36)
        Me.ckd_Opcoes.TabIndex = 8
        '
        'lbl_Empresa
        '
        Me.lbl_Empresa.AutoSize = True
        Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa.Location = New System.Drawing.Point(302, 9)
        Me.lbl_Empresa.Name = "lbl_Empresa"
        Me.lbl_Empresa.Size = New System.Drawing.Size(59, 13)
        Me.lbl_Empresa.TabIndex = 257
        Me.lbl_Empresa.Text = "EMPRESA"
        '
        'btn_Empresa
        '
        Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa.Location = New System.Drawing.Point(274, 4)
        Me.btn_Empresa.Name = "btn_Empresa"
        Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa.TabIndex = 1
        Me.btn_Empresa.Text = "..."
        Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(141, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 256
        Me.Label6.Text = "Empresa"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(214, 5)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa.TabIndex = 0
        Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(161, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 13)
        Me.Label5.TabIndex = 246
        Me.Label5.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(214, 28)
        Me.txt_Filial.MaxLength = 6
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 2
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(274, 27)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 3
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(302, 32)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 247
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Pesq_Arquivo_Material
        '
        Me.btn_Pesq_Arquivo_Material.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Pesq_Arquivo_Material.Location = New System.Drawing.Point(668, 50)
        Me.btn_Pesq_Arquivo_Material.Name = "btn_Pesq_Arquivo_Material"
        Me.btn_Pesq_Arquivo_Material.Size = New System.Drawing.Size(25, 23)
        Me.btn_Pesq_Arquivo_Material.TabIndex = 5
        Me.btn_Pesq_Arquivo_Material.TabStop = False
        Me.btn_Pesq_Arquivo_Material.Text = "..."
        Me.btn_Pesq_Arquivo_Material.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Pesq_Arquivo_Material.UseVisualStyleBackColor = True
        '
        'txt_Caminho_Arquivo_Materiais
        '
        Me.txt_Caminho_Arquivo_Materiais.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Caminho_Arquivo_Materiais.Location = New System.Drawing.Point(214, 51)
        Me.txt_Caminho_Arquivo_Materiais.Name = "txt_Caminho_Arquivo_Materiais"
        Me.txt_Caminho_Arquivo_Materiais.Size = New System.Drawing.Size(454, 21)
        Me.txt_Caminho_Arquivo_Materiais.TabIndex = 4
        Me.txt_Caminho_Arquivo_Materiais.Text = "c:\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(81, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 239
        Me.Label1.Text = "Caminho Materiais"
        '
        'TreeView
        '
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView.Location = New System.Drawing.Point(0, 348)
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Size = New System.Drawing.Size(726, 168)
        Me.TreeView.TabIndex = 10
        '
        'frm_Importar_Arquivo_Entrada_MD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(726, 516)
        Me.Controls.Add(Me.TreeView)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Importar_Arquivo_Entrada_MD"
        Me.Tag = "9"
        Me.Text = "Importar Arquivo Entrada TelveLor"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gb_Materiais.ResumeLayout(False)
        Me.gb_Materiais.PerformLayout()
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
    Friend WithEvents btn_Pesq_Arquivo_Material As System.Windows.Forms.Button
    Friend WithEvents txt_Caminho_Arquivo_Materiais As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Natureza As System.Windows.Forms.TextBox
    Friend WithEvents btn_Natureza As System.Windows.Forms.Button
    Friend WithEvents lbl_Natureza As System.Windows.Forms.Label
    Friend WithEvents txt_SubGrupo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_SubGrupo As System.Windows.Forms.Button
    Friend WithEvents lbl_SubGrupo As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ckd_Opcoes As System.Windows.Forms.CheckedListBox
    Friend WithEvents gb_Materiais As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Pesq_ArquivoNF As System.Windows.Forms.Button
    Friend WithEvents txt_Caminho_Notas_Fiscais As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Tipo_Item As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Tipo_Item As System.Windows.Forms.Label
    Friend WithEvents btn_Tipo_Item As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txt_Unidade As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btn_Unidade As System.Windows.Forms.Button
    Friend WithEvents lbl_Unidade As System.Windows.Forms.Label
End Class
