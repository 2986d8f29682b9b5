<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NFCe_Configuracoes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_NFCe_Configuracoes))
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
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_Historico_Alteracoes = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_Cod = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmb_Ambiente = New System.Windows.Forms.ComboBox()
        Me.lbl_Filial = New System.Windows.Forms.Label()
        Me.btn_Filial = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_Filial = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_Versao = New System.Windows.Forms.ComboBox()
        Me.stb_Usuarios = New System.Windows.Forms.StatusStrip()
        Me.ed_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtCadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Cadastro = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_Usuario = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_DtAtualizacao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ed_Usuario_Atualizou = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lbl_UsuarioAt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txt_Token_NFCe = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txt_Token_CSC_NFCe = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.bar_Menu.SuspendLayout()
        Me.stb_Usuarios.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Novo, Me.btn_Editar, Me.btn_Excluir, Me.separador1, Me.btn_Pesquisar, Me.btn_Imprimir, Me.separador2, Me.btn_Salvar, Me.btn_Cancelar, Me.separador3, Me.btn_Ajuda, Me.btn_Informacao, Me.separador4, Me.btn_Sair, Me.ToolStripSeparator1, Me.btn_Historico_Alteracoes})
        Me.bar_Menu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.bar_Menu.Location = New System.Drawing.Point(0, 0)
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.bar_Menu.Size = New System.Drawing.Size(692, 25)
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(70, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Código"
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(131, 55)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 2
        Me.lbl_Cod.Text = "00000"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(21, 150)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Ambiente NFC-e"
        '
        'cmb_Ambiente
        '
        Me.cmb_Ambiente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Ambiente.FormattingEnabled = True
        Me.cmb_Ambiente.Items.AddRange(New Object() {"1 - Produção", "2 - Testes/Homologação"})
        Me.cmb_Ambiente.Location = New System.Drawing.Point(131, 146)
        Me.cmb_Ambiente.Name = "cmb_Ambiente"
        Me.cmb_Ambiente.Size = New System.Drawing.Size(199, 21)
        Me.cmb_Ambiente.TabIndex = 8
        '
        'lbl_Filial
        '
        Me.lbl_Filial.AutoSize = True
        Me.lbl_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Filial.Location = New System.Drawing.Point(221, 76)
        Me.lbl_Filial.Name = "lbl_Filial"
        Me.lbl_Filial.Size = New System.Drawing.Size(43, 13)
        Me.lbl_Filial.TabIndex = 5
        Me.lbl_Filial.Text = "FILIAL"
        '
        'btn_Filial
        '
        Me.btn_Filial.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Filial.Location = New System.Drawing.Point(192, 71)
        Me.btn_Filial.Name = "btn_Filial"
        Me.btn_Filial.Size = New System.Drawing.Size(25, 23)
        Me.btn_Filial.TabIndex = 4
        Me.btn_Filial.TabStop = False
        Me.btn_Filial.Text = "..."
        Me.btn_Filial.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Filial.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(91, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Filial"
        '
        'txt_Filial
        '
        Me.txt_Filial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Filial.Location = New System.Drawing.Point(131, 72)
        Me.txt_Filial.MaxLength = 10
        Me.txt_Filial.Name = "txt_Filial"
        Me.txt_Filial.Size = New System.Drawing.Size(60, 21)
        Me.txt_Filial.TabIndex = 3
        Me.txt_Filial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 174)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Versão Schemas"
        '
        'cmb_Versao
        '
        Me.cmb_Versao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Versao.FormattingEnabled = True
        Me.cmb_Versao.Items.AddRange(New Object() {"3.00", "3.10", "4.00"})
        Me.cmb_Versao.Location = New System.Drawing.Point(131, 170)
        Me.cmb_Versao.Name = "cmb_Versao"
        Me.cmb_Versao.Size = New System.Drawing.Size(86, 21)
        Me.cmb_Versao.TabIndex = 9
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 25)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(692, 22)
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
        Me.lbl_UsuarioAt.Size = New System.Drawing.Size(106, 13)
        Me.lbl_UsuarioAt.Text = "Usuário Atualizou"
        '
        'txt_Token_NFCe
        '
        Me.txt_Token_NFCe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Token_NFCe.Location = New System.Drawing.Point(131, 96)
        Me.txt_Token_NFCe.MaxLength = 50
        Me.txt_Token_NFCe.Name = "txt_Token_NFCe"
        Me.txt_Token_NFCe.Size = New System.Drawing.Size(224, 21)
        Me.txt_Token_NFCe.TabIndex = 6
        Me.txt_Token_NFCe.Tag = "tag_Token_NFCe"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(29, 99)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(77, 13)
        Me.Label15.TabIndex = 283
        Me.Label15.Tag = "tag_Token_NFCe"
        Me.Label15.Text = "Token NFC-e"
        '
        'txt_Token_CSC_NFCe
        '
        Me.txt_Token_CSC_NFCe.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Token_CSC_NFCe.Location = New System.Drawing.Point(131, 120)
        Me.txt_Token_CSC_NFCe.MaxLength = 50
        Me.txt_Token_CSC_NFCe.Name = "txt_Token_CSC_NFCe"
        Me.txt_Token_CSC_NFCe.Size = New System.Drawing.Size(224, 21)
        Me.txt_Token_CSC_NFCe.TabIndex = 7
        Me.txt_Token_CSC_NFCe.Tag = "tag_Token_CSC_NFCe"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 285
        Me.Label4.Tag = "tag_Token_CSC_NFCe"
        Me.Label4.Text = "Token CSC NFC-e"
        '
        'frm_NFCe_Configuracoes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 197)
        Me.Controls.Add(Me.txt_Token_CSC_NFCe)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txt_Token_NFCe)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.stb_Usuarios)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmb_Versao)
        Me.Controls.Add(Me.lbl_Filial)
        Me.Controls.Add(Me.btn_Filial)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_Filial)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmb_Ambiente)
        Me.Controls.Add(Me.lbl_Cod)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_NFCe_Configuracoes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "7"
        Me.Text = "Configurações NFC-e"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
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
    Friend WithEvents lbl_Cod As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmb_Ambiente As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmb_Versao As System.Windows.Forms.ComboBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_Token_NFCe As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_Token_CSC_NFCe As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
