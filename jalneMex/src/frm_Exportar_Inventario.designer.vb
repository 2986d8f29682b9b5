Partial Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form
    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Exportar_Inventario))
Me.bar_Menu = New System.Windows.Forms.ToolStrip()
Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
Me.btn_Executar = New System.Windows.Forms.ToolStripButton()
Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
Me.Progress_Bar = New System.Windows.Forms.ToolStripProgressBar()
Me.fdb_DestinoArquivo = New System.Windows.Forms.FolderBrowserDialog()
Me.Panel = New System.Windows.Forms.Panel()
Me.lbl_Filial = New System.Windows.Forms.Label()
Me.lbl_Empresa = New System.Windows.Forms.Label()
Me.lbl_Filiais = New System.Windows.Forms.Label()
Me.btn_Filial = New System.Windows.Forms.Button()
Me.txt_Filial = New System.Windows.Forms.TextBox()
Me.lbl_Empresas = New System.Windows.Forms.Label()
Me.btn_Empresa = New System.Windows.Forms.Button()
Me.txt_Empresa = New System.Windows.Forms.TextBox()
Me.lbl_Entidade = New System.Windows.Forms.Label()
Me.lbl_Entidades = New System.Windows.Forms.Label()
Me.btn_Entidade = New System.Windows.Forms.Button()
Me.txt_Entidade = New System.Windows.Forms.TextBox()
Me.lbl_Produtos = New System.Windows.Forms.Label()
Me.lbl_Produto = New System.Windows.Forms.Label()
Me.btn_Produto = New System.Windows.Forms.Button()
Me.txt_Produto = New System.Windows.Forms.TextBox()
Me.lbl_Data_Fim = New System.Windows.Forms.Label()
Me.txt_DtFinal = New System.Windows.Forms.TextBox()
Me.lbl_Data_Ini = New System.Windows.Forms.Label()
Me.txt_DtInicial = New System.Windows.Forms.TextBox()
Me.GroupBox_Filtros = New System.Windows.Forms.GroupBox()
Me.GroupBox_Arquivo = New System.Windows.Forms.GroupBox()
Me.btn_Caminho = New System.Windows.Forms.Button()
Me.lbl_Caminho = New System.Windows.Forms.Label()
Me.txt_Caminho = New System.Windows.Forms.TextBox()
Me.GroupBox_Exportacao = New System.Windows.Forms.GroupBox()
Me.cmb_Tipo = New System.Windows.Forms.ComboBox()
Me.lbl_Acao = New System.Windows.Forms.Label()
Me.Panel1 = New System.Windows.Forms.Panel()
Me.TreeView = New System.Windows.Forms.TreeView()
Me.bar_Menu.SuspendLayout()
Me.Panel.SuspendLayout()
Me.GroupBox_Arquivo.SuspendLayout()
Me.GroupBox_Exportacao.SuspendLayout()
Me.Panel1.SuspendLayout()
Me.SuspendLayout()
'
'bar_Menu
'
Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Ajuda, Me.btn_Executar, Me.ToolStripSeparator1, Me.btn_Sair, Me.Progress_Bar})
Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
Me.bar_Menu.Name = "bar_Menu"
Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
Me.bar_Menu.Size = New System.Drawing.Size(926, 25)
Me.bar_Menu.TabIndex = 0
'
'btn_Ajuda
'
Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
Me.btn_Ajuda.Name = "btn_Ajuda"
Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
Me.btn_Ajuda.ToolTipText = "Ajuda"
'
'btn_Executar
'
Me.btn_Executar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
Me.btn_Executar.Image = CType(resources.GetObject("btn_Executar.Image"), System.Drawing.Image)
Me.btn_Executar.ImageTransparentColor = System.Drawing.Color.Magenta
Me.btn_Executar.Name = "btn_Executar"
Me.btn_Executar.Size = New System.Drawing.Size(23, 22)
Me.btn_Executar.Text = "Executar Exportação"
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
Me.btn_Sair.ToolTipText = "Sair"
'
'Progress_Bar
'
Me.Progress_Bar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
Me.Progress_Bar.AutoSize = False
Me.Progress_Bar.Name = "Progress_Bar"
Me.Progress_Bar.Size = New System.Drawing.Size(300, 22)
'
'Panel
'
Me.Panel.Controls.Add(Me.lbl_Filial)
Me.Panel.Controls.Add(Me.lbl_Empresa)
Me.Panel.Controls.Add(Me.lbl_Filiais)
Me.Panel.Controls.Add(Me.btn_Filial)
Me.Panel.Controls.Add(Me.txt_Filial)
Me.Panel.Controls.Add(Me.lbl_Empresas)
Me.Panel.Controls.Add(Me.btn_Empresa)
Me.Panel.Controls.Add(Me.txt_Empresa)
Me.Panel.Controls.Add(Me.lbl_Entidade)
Me.Panel.Controls.Add(Me.lbl_Entidades)
Me.Panel.Controls.Add(Me.btn_Entidade)
Me.Panel.Controls.Add(Me.txt_Entidade)
Me.Panel.Controls.Add(Me.lbl_Produtos)
Me.Panel.Controls.Add(Me.lbl_Produto)
Me.Panel.Controls.Add(Me.btn_Produto)
Me.Panel.Controls.Add(Me.txt_Produto)
Me.Panel.Controls.Add(Me.lbl_Data_Fim)
Me.Panel.Controls.Add(Me.txt_DtFinal)
Me.Panel.Controls.Add(Me.lbl_Data_Ini)
Me.Panel.Controls.Add(Me.txt_DtInicial)
Me.Panel.Controls.Add(Me.GroupBox_Filtros)
Me.Panel.Controls.Add(Me.GroupBox_Arquivo)
Me.Panel.Controls.Add(Me.GroupBox_Exportacao)
Me.Panel.Dock = System.Windows.Forms.DockStyle.Top
Me.Panel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Panel.Location = New System.Drawing.Point(0, 25)
Me.Panel.Name = "Panel"
Me.Panel.Size = New System.Drawing.Size(926, 330)
Me.Panel.TabIndex = 1
'
'lbl_Filial
'
Me.lbl_Filial.AutoSize = True
Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Filial.Location = New System.Drawing.Point(262, 224)
Me.lbl_Filial.Name = "lbl_Filial"
Me.lbl_Filial.Size = New System.Drawing.Size(0, 13)
Me.lbl_Filial.TabIndex = 199
'
'lbl_Empresa
'
Me.lbl_Empresa.AutoSize = True
Me.lbl_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Empresa.Location = New System.Drawing.Point(262, 200)
Me.lbl_Empresa.Name = "lbl_Empresa"
Me.lbl_Empresa.Size = New System.Drawing.Size(0, 13)
Me.lbl_Empresa.TabIndex = 198
'
'lbl_Filiais
'
Me.lbl_Filiais.AutoSize = True
Me.lbl_Filiais.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Filiais.Location = New System.Drawing.Point(125, 223)
Me.lbl_Filiais.Name = "lbl_Filiais"
Me.lbl_Filiais.Size = New System.Drawing.Size(32, 13)
Me.lbl_Filiais.TabIndex = 197
Me.lbl_Filiais.Text = "Filial"
'
'btn_Filial
'
Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btn_Filial.Location = New System.Drawing.Point(231, 218)
Me.btn_Filial.Name = "btn_Filial"
Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
Me.btn_Filial.TabIndex = 192
Me.btn_Filial.Text = "..."
Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.btn_Filial.UseVisualStyleBackColor = True
'
'txt_Filial
'
Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_Filial.Location = New System.Drawing.Point(170, 219)
Me.txt_Filial.MaxLength = 6
Me.txt_Filial.Name = "txt_Filial"
Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
Me.txt_Filial.TabIndex = 191
Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'lbl_Empresas
'
Me.lbl_Empresas.AutoSize = True
Me.lbl_Empresas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Empresas.Location = New System.Drawing.Point(101, 199)
Me.lbl_Empresas.Name = "lbl_Empresas"
Me.lbl_Empresas.Size = New System.Drawing.Size(56, 13)
Me.lbl_Empresas.TabIndex = 193
Me.lbl_Empresas.Text = "Empresa"
'
'btn_Empresa
'
Me.btn_Empresa.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btn_Empresa.Location = New System.Drawing.Point(231, 194)
Me.btn_Empresa.Name = "btn_Empresa"
Me.btn_Empresa.Size = New System.Drawing.Size(25, 23)
Me.btn_Empresa.TabIndex = 189
Me.btn_Empresa.Text = "..."
Me.btn_Empresa.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.btn_Empresa.UseVisualStyleBackColor = True
'
'txt_Empresa
'
Me.txt_Empresa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_Empresa.Location = New System.Drawing.Point(170, 195)
Me.txt_Empresa.MaxLength = 6
Me.txt_Empresa.Name = "txt_Empresa"
Me.txt_Empresa.Size = New System.Drawing.Size(60, 21)
Me.txt_Empresa.TabIndex = 188
Me.txt_Empresa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'lbl_Entidade
'
Me.lbl_Entidade.AutoSize = True
Me.lbl_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Entidade.Location = New System.Drawing.Point(262, 176)
Me.lbl_Entidade.Name = "lbl_Entidade"
Me.lbl_Entidade.Size = New System.Drawing.Size(0, 13)
Me.lbl_Entidade.TabIndex = 189
'
'lbl_Entidades
'
Me.lbl_Entidades.AutoSize = True
Me.lbl_Entidades.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Entidades.Location = New System.Drawing.Point(101, 175)
Me.lbl_Entidades.Name = "lbl_Entidades"
Me.lbl_Entidades.Size = New System.Drawing.Size(56, 13)
Me.lbl_Entidades.TabIndex = 188
Me.lbl_Entidades.Text = "Entidade"
'
'btn_Entidade
'
Me.btn_Entidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btn_Entidade.Location = New System.Drawing.Point(231, 170)
Me.btn_Entidade.Name = "btn_Entidade"
Me.btn_Entidade.Size = New System.Drawing.Size(25, 23)
Me.btn_Entidade.TabIndex = 187
Me.btn_Entidade.Text = "..."
Me.btn_Entidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.btn_Entidade.UseVisualStyleBackColor = True
'
'txt_Entidade
'
Me.txt_Entidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_Entidade.Location = New System.Drawing.Point(170, 171)
Me.txt_Entidade.MaxLength = 6
Me.txt_Entidade.Name = "txt_Entidade"
Me.txt_Entidade.Size = New System.Drawing.Size(60, 21)
Me.txt_Entidade.TabIndex = 186
Me.txt_Entidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'lbl_Produtos
'
Me.lbl_Produtos.AutoSize = True
Me.lbl_Produtos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Produtos.Location = New System.Drawing.Point(105, 151)
Me.lbl_Produtos.Name = "lbl_Produtos"
Me.lbl_Produtos.Size = New System.Drawing.Size(52, 13)
Me.lbl_Produtos.TabIndex = 185
Me.lbl_Produtos.Text = "Produto"
'
'lbl_Produto
'
Me.lbl_Produto.AutoSize = True
Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Produto.Location = New System.Drawing.Point(262, 152)
Me.lbl_Produto.Name = "lbl_Produto"
Me.lbl_Produto.Size = New System.Drawing.Size(0, 13)
Me.lbl_Produto.TabIndex = 184
'
'btn_Produto
'
Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btn_Produto.Location = New System.Drawing.Point(231, 146)
Me.btn_Produto.Name = "btn_Produto"
Me.btn_Produto.Size = New System.Drawing.Size(25, 23)
Me.btn_Produto.TabIndex = 176
Me.btn_Produto.Text = "..."
Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.btn_Produto.UseVisualStyleBackColor = True
'
'txt_Produto
'
Me.txt_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_Produto.Location = New System.Drawing.Point(170, 147)
Me.txt_Produto.MaxLength = 6
Me.txt_Produto.Name = "txt_Produto"
Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
Me.txt_Produto.TabIndex = 175
Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'lbl_Data_Fim
'
Me.lbl_Data_Fim.AutoSize = True
Me.lbl_Data_Fim.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Data_Fim.Location = New System.Drawing.Point(94, 127)
Me.lbl_Data_Fim.Name = "lbl_Data_Fim"
Me.lbl_Data_Fim.Size = New System.Drawing.Size(63, 13)
Me.lbl_Data_Fim.TabIndex = 175
Me.lbl_Data_Fim.Text = "Data Final"
'
'txt_DtFinal
'
Me.txt_DtFinal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_DtFinal.Location = New System.Drawing.Point(170, 123)
Me.txt_DtFinal.MaxLength = 10
Me.txt_DtFinal.Name = "txt_DtFinal"
Me.txt_DtFinal.Size = New System.Drawing.Size(86, 21)
Me.txt_DtFinal.TabIndex = 174
Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'lbl_Data_Ini
'
Me.lbl_Data_Ini.AutoSize = True
Me.lbl_Data_Ini.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Data_Ini.Location = New System.Drawing.Point(86, 103)
Me.lbl_Data_Ini.Name = "lbl_Data_Ini"
Me.lbl_Data_Ini.Size = New System.Drawing.Size(71, 13)
Me.lbl_Data_Ini.TabIndex = 173
Me.lbl_Data_Ini.Text = "Data Inicial"
'
'txt_DtInicial
'
Me.txt_DtInicial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_DtInicial.Location = New System.Drawing.Point(170, 99)
Me.txt_DtInicial.MaxLength = 10
Me.txt_DtInicial.Name = "txt_DtInicial"
Me.txt_DtInicial.Size = New System.Drawing.Size(86, 21)
Me.txt_DtInicial.TabIndex = 1
Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'GroupBox_Filtros
'
Me.GroupBox_Filtros.AutoSize = True
Me.GroupBox_Filtros.Location = New System.Drawing.Point(22, 84)
Me.GroupBox_Filtros.Name = "GroupBox_Filtros"
Me.GroupBox_Filtros.Size = New System.Drawing.Size(716, 167)
Me.GroupBox_Filtros.TabIndex = 200
Me.GroupBox_Filtros.TabStop = False
Me.GroupBox_Filtros.Text = "Filtros"
'
'GroupBox_Arquivo
'
Me.GroupBox_Arquivo.AutoSize = True
Me.GroupBox_Arquivo.Controls.Add(Me.btn_Caminho)
Me.GroupBox_Arquivo.Controls.Add(Me.lbl_Caminho)
Me.GroupBox_Arquivo.Controls.Add(Me.txt_Caminho)
Me.GroupBox_Arquivo.Location = New System.Drawing.Point(22, 253)
Me.GroupBox_Arquivo.Name = "GroupBox_Arquivo"
Me.GroupBox_Arquivo.Size = New System.Drawing.Size(716, 63)
Me.GroupBox_Arquivo.TabIndex = 201
Me.GroupBox_Arquivo.TabStop = False
Me.GroupBox_Arquivo.Text = "Arquivo"
'
'btn_Caminho
'
Me.btn_Caminho.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.btn_Caminho.Location = New System.Drawing.Point(462, 20)
Me.btn_Caminho.Name = "btn_Caminho"
Me.btn_Caminho.Size = New System.Drawing.Size(25, 23)
Me.btn_Caminho.TabIndex = 194
Me.btn_Caminho.Text = "..."
Me.btn_Caminho.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.btn_Caminho.UseVisualStyleBackColor = True
'
'lbl_Caminho
'
Me.lbl_Caminho.AutoSize = True
Me.lbl_Caminho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Caminho.Location = New System.Drawing.Point(83, 24)
Me.lbl_Caminho.Name = "lbl_Caminho"
Me.lbl_Caminho.Size = New System.Drawing.Size(56, 13)
Me.lbl_Caminho.TabIndex = 176
Me.lbl_Caminho.Text = "Caminho"
'
'txt_Caminho
'
Me.txt_Caminho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txt_Caminho.Location = New System.Drawing.Point(148, 21)
Me.txt_Caminho.MaxLength = 100
Me.txt_Caminho.Name = "txt_Caminho"
Me.txt_Caminho.Size = New System.Drawing.Size(313, 21)
Me.txt_Caminho.TabIndex = 193
Me.txt_Caminho.Text = "C:\Exp\"
'
'GroupBox_Exportacao
'
Me.GroupBox_Exportacao.AutoSize = True
Me.GroupBox_Exportacao.Controls.Add(Me.cmb_Tipo)
Me.GroupBox_Exportacao.Controls.Add(Me.lbl_Acao)
Me.GroupBox_Exportacao.Location = New System.Drawing.Point(22, 17)
Me.GroupBox_Exportacao.Name = "GroupBox_Exportacao"
Me.GroupBox_Exportacao.Size = New System.Drawing.Size(716, 66)
Me.GroupBox_Exportacao.TabIndex = 202
Me.GroupBox_Exportacao.TabStop = False
Me.GroupBox_Exportacao.Text = "Exportação"
'
'cmb_Tipo
'
Me.cmb_Tipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.cmb_Tipo.FormattingEnabled = True
Me.cmb_Tipo.Items.AddRange(New Object() {"Inventario", "Movimentação Do Produto", "Faturamento Documento-Item", "Contas a Pagar - Fornecedores", "Contas a Receber - Clientes", "Extrato de Conta Corrente", "Relatório Compras - Fornecedor", "Ordens de Compra - Produto", "Lançamentos Contábeis", "Relatório Fiscal - Entradas e Saídas", "Ressarcimento ICMS", "Custos - Conta Gerencial", "Custos - Centro de Custos", "Ordem de Produção - Produto", "Requisições - Cliente", "Cupom Fiscal - Redução Z", "Cupom Fiscal - Conferência", "Movimentação Kardex - Almoxarifado", "Movimentação Kardex - Lote", "Validar Estoque - Divergência Estoque/Kardex"})
Me.cmb_Tipo.Location = New System.Drawing.Point(148, 25)
Me.cmb_Tipo.Name = "cmb_Tipo"
Me.cmb_Tipo.Size = New System.Drawing.Size(255, 21)
Me.cmb_Tipo.TabIndex = 0
Me.cmb_Tipo.TabStop = False
'
'lbl_Acao
'
Me.lbl_Acao.AutoSize = True
Me.lbl_Acao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lbl_Acao.Location = New System.Drawing.Point(40, 28)
Me.lbl_Acao.Name = "lbl_Acao"
Me.lbl_Acao.Size = New System.Drawing.Size(95, 13)
Me.lbl_Acao.TabIndex = 171
Me.lbl_Acao.Text = "Tipo do Arquivo"
'
'Panel1
'
Me.Panel1.BackColor = System.Drawing.SystemColors.Window
Me.Panel1.Controls.Add(Me.TreeView)
Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
Me.Panel1.Location = New System.Drawing.Point(0, 355)
Me.Panel1.Name = "Panel1"
Me.Panel1.Size = New System.Drawing.Size(926, 96)
Me.Panel1.TabIndex = 2
'
'TreeView
'
Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
Me.TreeView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.TreeView.Location = New System.Drawing.Point(0, 0)
Me.TreeView.Name = "TreeView"
Me.TreeView.Size = New System.Drawing.Size(926, 96)
Me.TreeView.TabIndex = 16
'
'frm_Exportar_Inventario
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.ClientSize = New System.Drawing.Size(926, 451)
Me.Controls.Add(Me.Panel1)
Me.Controls.Add(Me.Panel)
Me.Controls.Add(Me.bar_Menu)
Me.KeyPreview = True
Me.Name = "frm_Exportar_Inventario"
Me.Tag = "9"
Me.Text = "Gerador Inventário"
Me.bar_Menu.ResumeLayout(False)
Me.bar_Menu.PerformLayout()
Me.Panel.ResumeLayout(False)
Me.Panel.PerformLayout()
Me.GroupBox_Arquivo.ResumeLayout(False)
Me.GroupBox_Arquivo.PerformLayout()
Me.GroupBox_Exportacao.ResumeLayout(False)
Me.GroupBox_Exportacao.PerformLayout()
Me.Panel1.ResumeLayout(False)
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents Progress_Bar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
End Class
