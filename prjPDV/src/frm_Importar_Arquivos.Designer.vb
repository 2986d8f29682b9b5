<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Importar_Arquivos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Importar_Arquivos))
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Novo = New System.Windows.Forms.ToolStripButton()
        Me.btn_Editar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Excluir = New System.Windows.Forms.ToolStripButton()
        Me.separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Pesquisar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Salvar = New System.Windows.Forms.ToolStripButton()
        Me.btn_Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.separador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Ajuda = New System.Windows.Forms.ToolStripButton()
        Me.btn_Informacao = New System.Windows.Forms.ToolStripButton()
        Me.separador4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Sair = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Arquivo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.btn_Buscar = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_OBS = New System.Windows.Forms.TextBox()
        Me.lk_Arquivo = New System.Windows.Forms.LinkLabel()
        Me.lkb_Pasta = New System.Windows.Forms.LinkLabel()
        Me.lbl_Pasta = New System.Windows.Forms.Label()
        Me.btn_Pasta = New System.Windows.Forms.Button()
        Me.txt_Pasta = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ed_NrItens = New System.Windows.Forms.TextBox()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pic_Imagem = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_Ativar = New System.Windows.Forms.Button()
        Me.btn_Capturar = New System.Windows.Forms.Button()
        Me.bar_Menu.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        CType(Me.pic_Imagem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(768, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Editar
        '
        Me.btn_Editar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Editar.Image = CType(resources.GetObject("btn_Editar.Image"), System.Drawing.Image)
        Me.btn_Editar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Editar.Name = "btn_Editar"
        Me.btn_Editar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Excluir
        '
        Me.btn_Excluir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Excluir.Image = CType(resources.GetObject("btn_Excluir.Image"), System.Drawing.Image)
        Me.btn_Excluir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Excluir.Name = "btn_Excluir"
        Me.btn_Excluir.Size = New System.Drawing.Size(23, 22)
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        '
        'separador2
        '
        Me.separador2.Name = "separador2"
        Me.separador2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Salvar
        '
        Me.btn_Salvar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Salvar.Image = CType(resources.GetObject("btn_Salvar.Image"), System.Drawing.Image)
        Me.btn_Salvar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Salvar.Name = "btn_Salvar"
        Me.btn_Salvar.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Cancelar.Image = CType(resources.GetObject("btn_Cancelar.Image"), System.Drawing.Image)
        Me.btn_Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(23, 22)
        '
        'separador3
        '
        Me.separador3.Name = "separador3"
        Me.separador3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Ajuda
        '
        Me.btn_Ajuda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Ajuda.Image = CType(resources.GetObject("btn_Ajuda.Image"), System.Drawing.Image)
        Me.btn_Ajuda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Ajuda.Name = "btn_Ajuda"
        Me.btn_Ajuda.Size = New System.Drawing.Size(23, 22)
        '
        'btn_Informacao
        '
        Me.btn_Informacao.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Informacao.Image = CType(resources.GetObject("btn_Informacao.Image"), System.Drawing.Image)
        Me.btn_Informacao.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Informacao.Name = "btn_Informacao"
        Me.btn_Informacao.Size = New System.Drawing.Size(23, 22)
        Me.btn_Informacao.Text = "ToolStripButton4"
        '
        'separador4
        '
        Me.separador4.Name = "separador4"
        Me.separador4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_Sair
        '
        Me.btn_Sair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Sair.Image = CType(resources.GetObject("btn_Sair.Image"), System.Drawing.Image)
        Me.btn_Sair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(23, 22)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(95, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Código"
        '
        'txt_Arquivo
        '
        Me.txt_Arquivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Arquivo.Location = New System.Drawing.Point(159, 76)
        Me.txt_Arquivo.Name = "txt_Arquivo"
        Me.txt_Arquivo.Size = New System.Drawing.Size(493, 21)
        Me.txt_Arquivo.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(37, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Nome do Arquivo"
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(159, 54)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 7
        Me.lbl_Cod.Text = "00000"
        '
        'btn_Buscar
        '
        Me.btn_Buscar.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Buscar.Location = New System.Drawing.Point(653, 75)
        Me.btn_Buscar.Name = "btn_Buscar"
        Me.btn_Buscar.Size = New System.Drawing.Size(25, 23)
        Me.btn_Buscar.TabIndex = 3
        Me.btn_Buscar.Text = "..."
        Me.btn_Buscar.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(70, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Observações"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(159, 150)
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS.Size = New System.Drawing.Size(493, 50)
        Me.txt_OBS.TabIndex = 8
        '
        'lk_Arquivo
        '
        Me.lk_Arquivo.AutoSize = True
        Me.lk_Arquivo.Location = New System.Drawing.Point(159, 103)
        Me.lk_Arquivo.Name = "lk_Arquivo"
        Me.lk_Arquivo.Size = New System.Drawing.Size(44, 13)
        Me.lk_Arquivo.TabIndex = 4
        Me.lk_Arquivo.TabStop = True
        Me.lk_Arquivo.Text = "Arquivo"
        '
        'lkb_Pasta
        '
        Me.lkb_Pasta.AutoSize = True
        Me.lkb_Pasta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkb_Pasta.LinkColor = System.Drawing.Color.Black
        Me.lkb_Pasta.Location = New System.Drawing.Point(99, 129)
        Me.lkb_Pasta.Name = "lkb_Pasta"
        Me.lkb_Pasta.Size = New System.Drawing.Size(39, 13)
        Me.lkb_Pasta.TabIndex = 183
        Me.lkb_Pasta.TabStop = True
        Me.lkb_Pasta.Text = "Pasta"
        '
        'lbl_Pasta
        '
        Me.lbl_Pasta.AutoSize = True
        Me.lbl_Pasta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Pasta.Location = New System.Drawing.Point(246, 129)
        Me.lbl_Pasta.Name = "lbl_Pasta"
        Me.lbl_Pasta.Size = New System.Drawing.Size(44, 13)
        Me.lbl_Pasta.TabIndex = 7
        Me.lbl_Pasta.Text = "PASTA"
        '
        'btn_Pasta
        '
        Me.btn_Pasta.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Pasta.Location = New System.Drawing.Point(219, 124)
        Me.btn_Pasta.Name = "btn_Pasta"
        Me.btn_Pasta.Size = New System.Drawing.Size(25, 23)
        Me.btn_Pasta.TabIndex = 6
        Me.btn_Pasta.TabStop = False
        Me.btn_Pasta.Text = "..."
        Me.btn_Pasta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Pasta.UseVisualStyleBackColor = True
        '
        'txt_Pasta
        '
        Me.txt_Pasta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Pasta.Location = New System.Drawing.Point(159, 125)
        Me.txt_Pasta.Name = "txt_Pasta"
        Me.txt_Pasta.Size = New System.Drawing.Size(60, 21)
        Me.txt_Pasta.TabIndex = 5
        Me.txt_Pasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(19, 207)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(121, 13)
        Me.Label27.TabIndex = 185
        Me.Label27.Text = "Número de Documentos"
        '
        'ed_NrItens
        '
        Me.ed_NrItens.BackColor = System.Drawing.SystemColors.Window
        Me.ed_NrItens.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_NrItens.Location = New System.Drawing.Point(159, 203)
        Me.ed_NrItens.Name = "ed_NrItens"
        Me.ed_NrItens.Size = New System.Drawing.Size(60, 21)
        Me.ed_NrItens.TabIndex = 9
        Me.ed_NrItens.Text = "0"
        Me.ed_NrItens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 25)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(768, 22)
        Me.stb_Usuarios.TabIndex = 1
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'ed_DtCadastro
        '
        Me.ed_DtCadastro.Name = "ed_DtCadastro"
        Me.ed_DtCadastro.Size = New System.Drawing.Size(93, 17)
        Me.ed_DtCadastro.Text = "Cadastrado em: "
        '
        'lbl_DtCadastro
        '
        Me.lbl_DtCadastro.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lbl_DtCadastro.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.lbl_DtCadastro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtCadastro.Name = "lbl_DtCadastro"
        Me.lbl_DtCadastro.Size = New System.Drawing.Size(130, 17)
        Me.lbl_DtCadastro.Text = "99/99/9999 00:00:00"
        Me.lbl_DtCadastro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ed_Usuario_Cadastro
        '
        Me.ed_Usuario_Cadastro.Name = "ed_Usuario_Cadastro"
        Me.ed_Usuario_Cadastro.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Cadastro.Text = " por "
        '
        'lbl_Usuario
        '
        Me.lbl_Usuario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Usuario.Name = "lbl_Usuario"
        Me.lbl_Usuario.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuario.Text = "Usuário Cadastrou"
        '
        'ed_DtAtualizacao
        '
        Me.ed_DtAtualizacao.Name = "ed_DtAtualizacao"
        Me.ed_DtAtualizacao.Size = New System.Drawing.Size(92, 17)
        Me.ed_DtAtualizacao.Text = " Atualizado em: "
        '
        'lbl_DtAtualizacao
        '
        Me.lbl_DtAtualizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DtAtualizacao.Name = "lbl_DtAtualizacao"
        Me.lbl_DtAtualizacao.Size = New System.Drawing.Size(140, 17)
        Me.lbl_DtAtualizacao.Text = "99/99/9999 00:00:0000"
        '
        'ed_Usuario_Atualizou
        '
        Me.ed_Usuario_Atualizou.Name = "ed_Usuario_Atualizou"
        Me.ed_Usuario_Atualizou.Size = New System.Drawing.Size(31, 17)
        Me.ed_Usuario_Atualizou.Text = " por "
        '
        'lbl_UsuarioAt
        '
        Me.lbl_UsuarioAt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAt.Name = "lbl_UsuarioAt"
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 17)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'pic_Imagem
        '
        Me.pic_Imagem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_Imagem.Location = New System.Drawing.Point(159, 228)
        Me.pic_Imagem.Name = "pic_Imagem"
        Me.pic_Imagem.Size = New System.Drawing.Size(400, 300)
        Me.pic_Imagem.TabIndex = 220
        Me.pic_Imagem.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 221
        Me.Label3.Text = "Captura Imagem WebCam"
        '
        'btn_Ativar
        '
        Me.btn_Ativar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btn_Ativar.Location = New System.Drawing.Point(565, 228)
        Me.btn_Ativar.Name = "btn_Ativar"
        Me.btn_Ativar.Size = New System.Drawing.Size(113, 23)
        Me.btn_Ativar.TabIndex = 10
        Me.btn_Ativar.Text = "Ativar"
        Me.btn_Ativar.UseVisualStyleBackColor = True
        '
        'btn_Capturar
        '
        Me.btn_Capturar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btn_Capturar.Location = New System.Drawing.Point(565, 254)
        Me.btn_Capturar.Name = "btn_Capturar"
        Me.btn_Capturar.Size = New System.Drawing.Size(113, 23)
        Me.btn_Capturar.TabIndex = 11
        Me.btn_Capturar.Text = "Capturar"
        Me.btn_Capturar.UseVisualStyleBackColor = True
        '
        'frm_Importar_Arquivos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 536)
        Me.Controls.Add(Me.btn_Capturar)
        Me.Controls.Add(Me.btn_Ativar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pic_Imagem)
        Me.Controls.Add(Me.stb_Usuarios)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.ed_NrItens)
        Me.Controls.Add(Me.lkb_Pasta)
        Me.Controls.Add(Me.lbl_Pasta)
        Me.Controls.Add(Me.btn_Pasta)
        Me.Controls.Add(Me.txt_Pasta)
        Me.Controls.Add(Me.lk_Arquivo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txt_OBS)
        Me.Controls.Add(Me.btn_Buscar)
        Me.Controls.Add(Me.lbl_Cod)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_Arquivo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Importar_Arquivos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importar Documentos / Biblioteca de Documentos"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        CType(Me.pic_Imagem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Novo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Editar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Excluir As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Salvar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Informacao As System.Windows.Forms.ToolStripButton
    Friend WithEvents separador4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_Arquivo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Cod As System.Windows.Forms.Label
    Friend WithEvents btn_Buscar As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents lk_Arquivo As System.Windows.Forms.LinkLabel
    Friend WithEvents lkb_Pasta As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl_Pasta As System.Windows.Forms.Label
    Friend WithEvents btn_Pasta As System.Windows.Forms.Button
    Friend WithEvents txt_Pasta As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ed_NrItens As System.Windows.Forms.TextBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pic_Imagem As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn_Ativar As System.Windows.Forms.Button
    Friend WithEvents btn_Capturar As System.Windows.Forms.Button
End Class
