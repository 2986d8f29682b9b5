<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Configuracao_PAFECF
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Configuracao_PAFECF))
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
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.miniToolStrip = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.txt_VersaoER = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Cod_MD5_Executaveis_PAF_ECF = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txt_Nro_Arquivos = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txt_Cod_MD5_Executavel = New System.Windows.Forms.TextBox()
        Me.txt_Nro_Laudo = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.bar_Menu.SuspendLayout()
        Me.pnl_Principal.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(772, 25)
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Novo
        '
        Me.btn_Novo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Novo.Image = CType(resources.GetObject("btn_Novo.Image"), System.Drawing.Image)
        Me.btn_Novo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Novo.Name = "btn_Novo"
        Me.btn_Novo.Size = New System.Drawing.Size(23, 22)
        Me.btn_Novo.Visible = False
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
        Me.btn_Excluir.Visible = False
        '
        'separador1
        '
        Me.separador1.Name = "separador1"
        Me.separador1.Size = New System.Drawing.Size(6, 25)
        Me.separador1.Visible = False
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Pesquisar.Image = CType(resources.GetObject("btn_Pesquisar.Image"), System.Drawing.Image)
        Me.btn_Pesquisar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(23, 22)
        Me.btn_Pesquisar.Visible = False
        '
        'btn_Imprimir
        '
        Me.btn_Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Imprimir.Image = CType(resources.GetObject("btn_Imprimir.Image"), System.Drawing.Image)
        Me.btn_Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Imprimir.Name = "btn_Imprimir"
        Me.btn_Imprimir.Size = New System.Drawing.Size(23, 22)
        Me.btn_Imprimir.Visible = False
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
        'btn_Historico_Alteracoes
        '
        Me.btn_Historico_Alteracoes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_Historico_Alteracoes.Image = CType(resources.GetObject("btn_Historico_Alteracoes.Image"), System.Drawing.Image)
        Me.btn_Historico_Alteracoes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_Historico_Alteracoes.Name = "btn_Historico_Alteracoes"
        Me.btn_Historico_Alteracoes.Size = New System.Drawing.Size(23, 22)
        Me.btn_Historico_Alteracoes.ToolTipText = "Log / Histórico de Alterações"
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(759, 22)
        Me.miniToolStrip.TabIndex = 0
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
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(772, 24)
        Me.pnl_Principal.TabIndex = 1
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(755, 22)
        Me.stb_Usuarios.TabIndex = 0
        Me.stb_Usuarios.Text = "StatusStrip1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lbl_Cod)
        Me.GroupBox1.Controls.Add(Me.txt_VersaoER)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.txt_Cod_MD5_Executaveis_PAF_ECF)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.txt_Nro_Arquivos)
        Me.GroupBox1.Controls.Add(Me.Label55)
        Me.GroupBox1.Controls.Add(Me.txt_Cod_MD5_Executavel)
        Me.GroupBox1.Controls.Add(Me.txt_Nro_Laudo)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 50)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(768, 160)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Dados do Laudo"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(155, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 203
        Me.Label6.Text = "Código"
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(216, 17)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 204
        Me.lbl_Cod.Text = "00000"
        '
        'txt_VersaoER
        '
        Me.txt_VersaoER.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VersaoER.Location = New System.Drawing.Point(216, 56)
        Me.txt_VersaoER.MaxLength = 2
        Me.txt_VersaoER.Name = "txt_VersaoER"
        Me.txt_VersaoER.Size = New System.Drawing.Size(85, 21)
        Me.txt_VersaoER.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(137, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 177
        Me.Label1.Text = "Versão ER"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label15.Location = New System.Drawing.Point(8, 129)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(192, 13)
        Me.Label15.TabIndex = 175
        Me.Label15.Text = "Código MD5 Executáveis PAF-ECF"
        '
        'txt_Cod_MD5_Executaveis_PAF_ECF
        '
        Me.txt_Cod_MD5_Executaveis_PAF_ECF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_MD5_Executaveis_PAF_ECF.Location = New System.Drawing.Point(216, 125)
        Me.txt_Cod_MD5_Executaveis_PAF_ECF.Name = "txt_Cod_MD5_Executaveis_PAF_ECF"
        Me.txt_Cod_MD5_Executaveis_PAF_ECF.Size = New System.Drawing.Size(335, 21)
        Me.txt_Cod_MD5_Executaveis_PAF_ECF.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label14.Location = New System.Drawing.Point(79, 83)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(121, 13)
        Me.Label14.TabIndex = 173
        Me.Label14.Text = "Número de Arquivos"
        '
        'txt_Nro_Arquivos
        '
        Me.txt_Nro_Arquivos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nro_Arquivos.Location = New System.Drawing.Point(216, 79)
        Me.txt_Nro_Arquivos.Name = "txt_Nro_Arquivos"
        Me.txt_Nro_Arquivos.Size = New System.Drawing.Size(85, 21)
        Me.txt_Nro_Arquivos.TabIndex = 2
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(62, 105)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(138, 13)
        Me.Label55.TabIndex = 164
        Me.Label55.Text = "Código MD5 Executável"
        '
        'txt_Cod_MD5_Executavel
        '
        Me.txt_Cod_MD5_Executavel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod_MD5_Executavel.Location = New System.Drawing.Point(216, 102)
        Me.txt_Cod_MD5_Executavel.Name = "txt_Cod_MD5_Executavel"
        Me.txt_Cod_MD5_Executavel.Size = New System.Drawing.Size(335, 21)
        Me.txt_Cod_MD5_Executavel.TabIndex = 3
        '
        'txt_Nro_Laudo
        '
        Me.txt_Nro_Laudo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nro_Laudo.Location = New System.Drawing.Point(216, 33)
        Me.txt_Nro_Laudo.MaxLength = 2
        Me.txt_Nro_Laudo.Name = "txt_Nro_Laudo"
        Me.txt_Nro_Laudo.Size = New System.Drawing.Size(85, 21)
        Me.txt_Nro_Laudo.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label27.Location = New System.Drawing.Point(95, 37)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(105, 13)
        Me.Label27.TabIndex = 161
        Me.Label27.Text = "Número do Laudo"
        '
        'frm_Configuracao_PAFECF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 215)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Configuracao_PAFECF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração PAF ECF"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bar_Menu As ToolStrip
    Friend WithEvents btn_Novo As ToolStripButton
    Friend WithEvents btn_Editar As ToolStripButton
    Friend WithEvents btn_Excluir As ToolStripButton
    Friend WithEvents separador1 As ToolStripSeparator
    Friend WithEvents btn_Pesquisar As ToolStripButton
    Friend WithEvents btn_Imprimir As ToolStripButton
    Friend WithEvents separador2 As ToolStripSeparator
    Friend WithEvents btn_Salvar As ToolStripButton
    Friend WithEvents btn_Cancelar As ToolStripButton
    Friend WithEvents separador3 As ToolStripSeparator
    Friend WithEvents btn_Ajuda As ToolStripButton
    Friend WithEvents btn_Informacao As ToolStripButton
    Friend WithEvents separador4 As ToolStripSeparator
    Friend WithEvents btn_Sair As ToolStripButton
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents miniToolStrip As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents lbl_Cod As Label
    Friend WithEvents txt_VersaoER As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents txt_Cod_MD5_Executaveis_PAF_ECF As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txt_Nro_Arquivos As TextBox
    Friend WithEvents Label55 As Label
    Friend WithEvents txt_Cod_MD5_Executavel As TextBox
    Friend WithEvents txt_Nro_Laudo As TextBox
    Friend WithEvents Label27 As Label
End Class
