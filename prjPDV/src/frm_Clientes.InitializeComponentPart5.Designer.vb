Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(59, 74)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(101, 13)
        Me.Label47.TabIndex = 110
        Me.Label47.Tag = "tag_Endereco_Cobranca"
        Me.Label47.Text = "Endereço Cobrança"
        '
        'txt_Numero_Cobranca
        '
        Me.txt_Numero_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Numero_Cobranca.Location = New System.Drawing.Point(176, 94)
        Me.txt_Numero_Cobranca.MaxLength = 9
        Me.txt_Numero_Cobranca.Name = "txt_Numero_Cobranca"
        Me.txt_Numero_Cobranca.Size = New System.Drawing.Size(60, 21)
        Me.txt_Numero_Cobranca.TabIndex = 5
        Me.txt_Numero_Cobranca.Tag = "tag_Numero_Cobranca"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(67, 98)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(93, 13)
        Me.Label49.TabIndex = 111
        Me.Label49.Tag = "tag_Numero_Cobranca"
        Me.Label49.Text = "Número Cobrança"
        '
        'txt_Letra_Cobranca
        '
        Me.txt_Letra_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Letra_Cobranca.Location = New System.Drawing.Point(176, 118)
        Me.txt_Letra_Cobranca.MaxLength = 3
        Me.txt_Letra_Cobranca.Name = "txt_Letra_Cobranca"
        Me.txt_Letra_Cobranca.Size = New System.Drawing.Size(60, 21)
        Me.txt_Letra_Cobranca.TabIndex = 6
        Me.txt_Letra_Cobranca.Tag = "tag_Letra_Cobranca"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(79, 122)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(81, 13)
        Me.Label50.TabIndex = 112
        Me.Label50.Tag = "tag_Letra_Cobranca"
        Me.Label50.Text = "Letra Cobrança"
        '
        'txt_CxPostal_Cobranca
        '
        Me.txt_CxPostal_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CxPostal_Cobranca.Location = New System.Drawing.Point(176, 142)
        Me.txt_CxPostal_Cobranca.Name = "txt_CxPostal_Cobranca"
        Me.txt_CxPostal_Cobranca.Size = New System.Drawing.Size(60, 21)
        Me.txt_CxPostal_Cobranca.TabIndex = 7
        Me.txt_CxPostal_Cobranca.Tag = "tag_CxPostal_Cobranca"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(45, 146)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(115, 13)
        Me.Label51.TabIndex = 113
        Me.Label51.Tag = "tag_CxPostal_Cobranca"
        Me.Label51.Text = "Caixa Postal Cobrança"
        '
        'txt_Complemento_Cobranca
        '
        Me.txt_Complemento_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complemento_Cobranca.Location = New System.Drawing.Point(176, 166)
        Me.txt_Complemento_Cobranca.MaxLength = 50
        Me.txt_Complemento_Cobranca.Name = "txt_Complemento_Cobranca"
        Me.txt_Complemento_Cobranca.Size = New System.Drawing.Size(158, 21)
        Me.txt_Complemento_Cobranca.TabIndex = 8
        Me.txt_Complemento_Cobranca.Tag = "tag_Complemento_Cobranca"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(39, 170)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(121, 13)
        Me.Label52.TabIndex = 114
        Me.Label52.Tag = "tag_Complemento_Cobranca"
        Me.Label52.Text = "Complemento Cobrança"
        '
        'txt_Bairro_Cobranca
        '
        Me.txt_Bairro_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro_Cobranca.Location = New System.Drawing.Point(176, 190)
        Me.txt_Bairro_Cobranca.MaxLength = 40
        Me.txt_Bairro_Cobranca.Name = "txt_Bairro_Cobranca"
        Me.txt_Bairro_Cobranca.Size = New System.Drawing.Size(335, 21)
        Me.txt_Bairro_Cobranca.TabIndex = 9
        Me.txt_Bairro_Cobranca.Tag = "tag_Bairro_Cobranca"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(76, 194)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(84, 13)
        Me.Label53.TabIndex = 115
        Me.Label53.Tag = "tag_Bairro_Cobranca"
        Me.Label53.Text = "Bairro Cobrança"
        '
        'pnl_Cabecalho
        '
        Me.pnl_Cabecalho.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl_Cabecalho.Controls.Add(Me.cmb_Ativo)
        Me.pnl_Cabecalho.Controls.Add(Me.Label124)
        Me.pnl_Cabecalho.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Cabecalho.Controls.Add(Me.txt_NrCNPJ)
        Me.pnl_Cabecalho.Controls.Add(Me.Label7)
        Me.pnl_Cabecalho.Controls.Add(Me.txt_Fantasia)
        Me.pnl_Cabecalho.Controls.Add(Me.Label6)
        Me.pnl_Cabecalho.Controls.Add(Me.txt_Entidade)
        Me.pnl_Cabecalho.Controls.Add(Me.Label3)
        Me.pnl_Cabecalho.Controls.Add(Me.lbl_Cod)
        Me.pnl_Cabecalho.Controls.Add(Me.Label1)
        Me.pnl_Cabecalho.Controls.Add(Me.txt_Codigo)
        Me.pnl_Cabecalho.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cabecalho.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Cabecalho.Name = "pnl_Cabecalho"
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(1245, 144)
        Me.pnl_Cabecalho.TabIndex = 1
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1241, 22)
        Me.stb_Usuarios.TabIndex = 0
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
        'pnl_Principal
        '
        Me.pnl_Principal.AutoScroll = True
        Me.pnl_Principal.AutoScrollMargin = New System.Drawing.Size(0, 10)
        Me.pnl_Principal.Controls.Add(Me.Panel58)
        Me.pnl_Principal.Controls.Add(Me.Panel57)
        Me.pnl_Principal.Controls.Add(Me.pnl_Convenio)
        Me.pnl_Principal.Controls.Add(Me.pnl_Dados_Padrao)
        Me.pnl_Principal.Controls.Add(Me.Panel55)
        Me.pnl_Principal.Controls.Add(Me.Panel54)
        Me.pnl_Principal.Controls.Add(Me.Panel53)
        Me.pnl_Principal.Controls.Add(Me.Panel52)
        Me.pnl_Principal.Controls.Add(Me.Panel51)
        Me.pnl_Principal.Controls.Add(Me.Panel50)
        Me.pnl_Principal.Controls.Add(Me.Panel49)
        Me.pnl_Principal.Controls.Add(Me.Panel48)
        Me.pnl_Principal.Controls.Add(Me.Panel47)
        Me.pnl_Principal.Controls.Add(Me.Panel46)
        Me.pnl_Principal.Controls.Add(Me.Panel45)
        Me.pnl_Principal.Controls.Add(Me.Panel44)
        Me.pnl_Principal.Controls.Add(Me.Panel43)
        Me.pnl_Principal.Controls.Add(Me.Panel42)
        Me.pnl_Principal.Controls.Add(Me.Panel41)
        Me.pnl_Principal.Controls.Add(Me.Panel40)
        Me.pnl_Principal.Controls.Add(Me.Panel39)
        Me.pnl_Principal.Controls.Add(Me.Panel38)
        Me.pnl_Principal.Controls.Add(Me.Panel37)
        Me.pnl_Principal.Controls.Add(Me.Panel36)
        Me.pnl_Principal.Controls.Add(Me.Panel35)
        Me.pnl_Principal.Controls.Add(Me.Panel34)
        Me.pnl_Principal.Controls.Add(Me.Panel33)
        Me.pnl_Principal.Controls.Add(Me.Panel32)
        Me.pnl_Principal.Controls.Add(Me.Panel31)
        Me.pnl_Principal.Controls.Add(Me.Panel30)
        Me.pnl_Principal.Controls.Add(Me.Panel29)
        Me.pnl_Principal.Controls.Add(Me.Panel28)
        Me.pnl_Principal.Controls.Add(Me.Panel27)
        Me.pnl_Principal.Controls.Add(Me.Panel26)
        Me.pnl_Principal.Controls.Add(Me.Panel25)
        Me.pnl_Principal.Controls.Add(Me.Panel24)
        Me.pnl_Principal.Controls.Add(Me.Panel23)
        Me.pnl_Principal.Controls.Add(Me.Panel22)
        Me.pnl_Principal.Controls.Add(Me.Panel21)
        Me.pnl_Principal.Controls.Add(Me.Panel20)
        Me.pnl_Principal.Controls.Add(Me.Panel19)
        Me.pnl_Principal.Controls.Add(Me.Panel18)
        Me.pnl_Principal.Controls.Add(Me.Panel16)
        Me.pnl_Principal.Controls.Add(Me.Panel15)
        Me.pnl_Principal.Controls.Add(Me.Panel14)
        Me.pnl_Principal.Controls.Add(Me.Panel13)
        Me.pnl_Principal.Controls.Add(Me.Panel12)
        Me.pnl_Principal.Controls.Add(Me.Panel11)
        Me.pnl_Principal.Controls.Add(Me.Panel10)
        Me.pnl_Principal.Controls.Add(Me.Panel9)
        Me.pnl_Principal.Controls.Add(Me.Panel8)
        Me.pnl_Principal.Controls.Add(Me.Panel7)
        Me.pnl_Principal.Controls.Add(Me.Panel6)
        Me.pnl_Principal.Controls.Add(Me.Panel5)
        Me.pnl_Principal.Controls.Add(Me.Panel4)
        Me.pnl_Principal.Controls.Add(Me.Panel3)
        Me.pnl_Principal.Controls.Add(Me.Panel2)
        Me.pnl_Principal.Controls.Add(Me.Panel1)
        Me.pnl_Principal.Controls.Add(Me.lay_Produto)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 169)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1245, 580)
        Me.pnl_Principal.TabIndex = 2
        '
        'Panel58
        '
        Me.Panel58.Controls.Add(Me.gb_Conjuge)
        Me.Panel58.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel58.Location = New System.Drawing.Point(0, 3603)
        Me.Panel58.Name = "Panel58"
        Me.Panel58.Size = New System.Drawing.Size(1228, 423)
        Me.Panel58.TabIndex = 338
        Me.Panel58.Tag = "tag_Conjuge"
        '
        'Panel57
        '
        Me.Panel57.Controls.Add(Me.gb_PessoaFisica)
        Me.Panel57.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel57.Location = New System.Drawing.Point(0, 2842)
        Me.Panel57.Name = "Panel57"
        Me.Panel57.Size = New System.Drawing.Size(1228, 761)
        Me.Panel57.TabIndex = 337
        Me.Panel57.Tag = "tag_Pessoa_Fisica"
        '
        'pnl_Convenio
        '
        Me.pnl_Convenio.Controls.Add(Me.gb_Convenio)
        Me.pnl_Convenio.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Convenio.Location = New System.Drawing.Point(0, 2683)
        Me.pnl_Convenio.Name = "pnl_Convenio"
        Me.pnl_Convenio.Size = New System.Drawing.Size(1228, 159)
        Me.pnl_Convenio.TabIndex = 336
        Me.pnl_Convenio.Tag = "tag_Convenio_Configuracoes"
        '
        'gb_Convenio
        '
        Me.gb_Convenio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_Convenio.Controls.Add(Me.lbl_Convenio)
        Me.gb_Convenio.Controls.Add(Me.ed_Vl_Credito_Utilizado)
        Me.gb_Convenio.Controls.Add(Me.Label163)
        Me.gb_Convenio.Controls.Add(Me.Label147)
        Me.gb_Convenio.Controls.Add(Me.btn_Convenio)
        Me.gb_Convenio.Controls.Add(Me.txt_DtLimite_Credito)
        Me.gb_Convenio.Controls.Add(Me.txt_Empresa_Convenio)
        Me.gb_Convenio.Controls.Add(Me.Label153)
        Me.gb_Convenio.Controls.Add(Me.Label146)
        Me.gb_Convenio.Controls.Add(Me.btn_Empresa_Convenio)
        Me.gb_Convenio.Controls.Add(Me.lbl_Empresa_Convenio)
        Me.gb_Convenio.Controls.Add(Me.txt_VlLimite_Credito)
        Me.gb_Convenio.Controls.Add(Me.txt_Convenio)
        Me.gb_Convenio.Controls.Add(Me.Label160)
        Me.gb_Convenio.Location = New System.Drawing.Point(8, 6)
        Me.gb_Convenio.Name = "gb_Convenio"
        Me.gb_Convenio.Size = New System.Drawing.Size(1204, 142)
        Me.gb_Convenio.TabIndex = 67
        Me.gb_Convenio.TabStop = False
        Me.gb_Convenio.Tag = "tag_Convenio_Configuracoes"
        Me.gb_Convenio.Text = "Configurações para Venda Convênio"
        '
        'ed_Vl_Credito_Utilizado
        '
        Me.ed_Vl_Credito_Utilizado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Vl_Credito_Utilizado.Location = New System.Drawing.Point(173, 116)
        Me.ed_Vl_Credito_Utilizado.MaxLength = 9
        Me.ed_Vl_Credito_Utilizado.Name = "ed_Vl_Credito_Utilizado"
        Me.ed_Vl_Credito_Utilizado.Size = New System.Drawing.Size(83, 21)
        Me.ed_Vl_Credito_Utilizado.TabIndex = 6
        Me.ed_Vl_Credito_Utilizado.Tag = "tag_Vl_Credito_Utilizado"
        Me.ed_Vl_Credito_Utilizado.Text = "0,00"
        Me.ed_Vl_Credito_Utilizado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label163
        '
        Me.Label163.AutoSize = True
        Me.Label163.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label163.Location = New System.Drawing.Point(45, 119)
        Me.Label163.Name = "Label163"
        Me.Label163.Size = New System.Drawing.Size(112, 13)
        Me.Label163.TabIndex = 222
        Me.Label163.Tag = "tag_Vl_Credito_Utilizado"
        Me.Label163.Text = "Valor Crédito Utilizado"
        '
        'Label147
        '
        Me.Label147.AutoSize = True
        Me.Label147.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label147.Location = New System.Drawing.Point(44, 48)
        Me.Label147.Name = "Label147"
        Me.Label147.Size = New System.Drawing.Size(113, 13)
        Me.Label147.TabIndex = 192
        Me.Label147.Tag = "tag_DtLimite_Credito"
        Me.Label147.Text = "Data Limite de Crédito"
        '
        'txt_DtLimite_Credito
        '
        Me.txt_DtLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtLimite_Credito.Location = New System.Drawing.Point(173, 44)
        Me.txt_DtLimite_Credito.MaxLength = 10
        Me.txt_DtLimite_Credito.Name = "txt_DtLimite_Credito"
        Me.txt_DtLimite_Credito.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtLimite_Credito.TabIndex = 2
        Me.txt_DtLimite_Credito.Tag = "tag_DtLimite_Credito"
        Me.txt_DtLimite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Empresa_Convenio
        '
        Me.txt_Empresa_Convenio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa_Convenio.Location = New System.Drawing.Point(173, 68)
        Me.txt_Empresa_Convenio.Name = "txt_Empresa_Convenio"
        Me.txt_Empresa_Convenio.Size = New System.Drawing.Size(60, 21)
        Me.txt_Empresa_Convenio.TabIndex = 3
        Me.txt_Empresa_Convenio.Tag = "tag_Empresa_Convenio"
        Me.txt_Empresa_Convenio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label153
        '
        Me.Label153.AutoSize = True
        Me.Label153.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label153.Location = New System.Drawing.Point(61, 72)
        Me.Label153.Name = "Label153"
        Me.Label153.Size = New System.Drawing.Size(96, 13)
        Me.Label153.TabIndex = 206
        Me.Label153.Tag = "tag_Empresa_Convenio"
        Me.Label153.Text = "Empresa Convênio"
        '
        'btn_Empresa_Convenio
        '
        Me.btn_Empresa_Convenio.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Empresa_Convenio.Location = New System.Drawing.Point(233, 67)
        Me.btn_Empresa_Convenio.Name = "btn_Empresa_Convenio"
        Me.btn_Empresa_Convenio.Size = New System.Drawing.Size(25, 23)
        Me.btn_Empresa_Convenio.TabIndex = 4
        Me.btn_Empresa_Convenio.TabStop = False
        Me.btn_Empresa_Convenio.Tag = "tag_Empresa_Convenio"
        Me.btn_Empresa_Convenio.Text = "..."
        Me.btn_Empresa_Convenio.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Empresa_Convenio.UseVisualStyleBackColor = True
        '
        'lbl_Empresa_Convenio
        '
        Me.lbl_Empresa_Convenio.AutoSize = True
        Me.lbl_Empresa_Convenio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Empresa_Convenio.Location = New System.Drawing.Point(260, 72)
        Me.lbl_Empresa_Convenio.Name = "lbl_Empresa_Convenio"
        Me.lbl_Empresa_Convenio.Size = New System.Drawing.Size(117, 13)
        Me.lbl_Empresa_Convenio.TabIndex = 205
        Me.lbl_Empresa_Convenio.Tag = ""
        Me.lbl_Empresa_Convenio.Text = "EMPRESA CONVENIO"
        '
        'txt_VlLimite_Credito
        '
        Me.txt_VlLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlLimite_Credito.Location = New System.Drawing.Point(173, 92)
        Me.txt_VlLimite_Credito.MaxLength = 9
        Me.txt_VlLimite_Credito.Name = "txt_VlLimite_Credito"
        Me.txt_VlLimite_Credito.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlLimite_Credito.TabIndex = 5
        Me.txt_VlLimite_Credito.Tag = "tag_VlLimite_Credito"
        Me.txt_VlLimite_Credito.Text = "0,00"
        Me.txt_VlLimite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label160
        '
        Me.Label160.AutoSize = True
        Me.Label160.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label160.Location = New System.Drawing.Point(28, 96)
        Me.Label160.Name = "Label160"
        Me.Label160.Size = New System.Drawing.Size(129, 13)
        Me.Label160.TabIndex = 216
        Me.Label160.Tag = "tag_VlLimite_Credito"
        Me.Label160.Text = "Valor do Limite de Crédito"
        '
        'pnl_Dados_Padrao
        '
        Me.pnl_Dados_Padrao.Controls.Add(Me.gb_DadosPadrao)
        Me.pnl_Dados_Padrao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Dados_Padrao.Location = New System.Drawing.Point(0, 2224)
        Me.pnl_Dados_Padrao.Name = "pnl_Dados_Padrao"
        Me.pnl_Dados_Padrao.Size = New System.Drawing.Size(1228, 459)
        Me.pnl_Dados_Padrao.TabIndex = 335
        Me.pnl_Dados_Padrao.Tag = "tag_Dados_Padroes"
        '
        'Panel55
        '
        Me.Panel55.Controls.Add(Me.gb_Endereco_Entrega)
        Me.Panel55.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel55.Location = New System.Drawing.Point(0, 1990)
        Me.Panel55.Name = "Panel55"
        Me.Panel55.Size = New System.Drawing.Size(1228, 234)
        Me.Panel55.TabIndex = 334
        Me.Panel55.Tag = "tag_Endereco_Entrega"
        '
        'Panel54
        '
        Me.Panel54.Controls.Add(Me.gb_EnderecoCobranca)
        Me.Panel54.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel54.Location = New System.Drawing.Point(0, 1758)
        Me.Panel54.Name = "Panel54"
        Me.Panel54.Size = New System.Drawing.Size(1228, 232)
        Me.Panel54.TabIndex = 333
        Me.Panel54.Tag = "tag_Endereco_Cobranca"
        '
        'Panel53
        '
        Me.Panel53.Controls.Add(Me.GroupBox1)
        Me.Panel53.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel53.Location = New System.Drawing.Point(0, 1668)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Size = New System.Drawing.Size(1228, 90)
        Me.Panel53.TabIndex = 332
        Me.Panel53.Tag = "tag_Enviar_Email_Automaticamente"
        '
        'Panel52
        '
        Me.Panel52.Controls.Add(Me.txt_NrRegistro_Internacional)
        Me.Panel52.Controls.Add(Me.Label144)
        Me.Panel52.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel52.Location = New System.Drawing.Point(0, 1644)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(1228, 24)
        Me.Panel52.TabIndex = 331
        Me.Panel52.Tag = "tag_NrRegistro_Internacional"
        '
        'txt_NrRegistro_Internacional
        '
        Me.txt_NrRegistro_Internacional.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrRegistro_Internacional.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrRegistro_Internacional.MaxLength = 30
        Me.txt_NrRegistro_Internacional.Name = "txt_NrRegistro_Internacional"
        Me.txt_NrRegistro_Internacional.Size = New System.Drawing.Size(194, 21)
        Me.txt_NrRegistro_Internacional.TabIndex = 61
        Me.txt_NrRegistro_Internacional.Tag = "tag_NrRegistro_Internacional"
        Me.txt_NrRegistro_Internacional.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label144
        '
        Me.Label144.AutoSize = True
        Me.Label144.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label144.Location = New System.Drawing.Point(7, 6)
        Me.Label144.Name = "Label144"
        Me.Label144.Size = New System.Drawing.Size(149, 13)
        Me.Label144.TabIndex = 278
        Me.Label144.Tag = "tag_NrRegistro_Internacional"
        Me.Label144.Text = "Código Registro Internacional"
        '
        'Panel51
        '
        Me.Panel51.Controls.Add(Me.txt_NrSequencial)
        Me.Panel51.Controls.Add(Me.Label125)
        Me.Panel51.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel51.Location = New System.Drawing.Point(0, 1620)
        Me.Panel51.Name = "Panel51"
        Me.Panel51.Size = New System.Drawing.Size(1228, 24)
        Me.Panel51.TabIndex = 330
        Me.Panel51.Tag = "tag_NrSequencial"
        '
        'Panel50
        '
        Me.Panel50.Controls.Add(Me.txt_Comentarios)
        Me.Panel50.Controls.Add(Me.Label62)
        Me.Panel50.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel50.Location = New System.Drawing.Point(0, 1528)
        Me.Panel50.Name = "Panel50"
        Me.Panel50.Size = New System.Drawing.Size(1228, 92)
        Me.Panel50.TabIndex = 329
        Me.Panel50.Tag = "tag_Comentarios"
        '
        'Panel49
        '
        Me.Panel49.Controls.Add(Me.txt_OBS)
        Me.Panel49.Controls.Add(Me.Label37)
        Me.Panel49.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel49.Location = New System.Drawing.Point(0, 1459)
        Me.Panel49.Name = "Panel49"
        Me.Panel49.Size = New System.Drawing.Size(1228, 69)
        Me.Panel49.TabIndex = 328
        Me.Panel49.Tag = "tag_OBS"
        '
        'Panel48
        '
        Me.Panel48.Controls.Add(Me.txt_OBS_NF)
        Me.Panel48.Controls.Add(Me.Label71)
        Me.Panel48.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel48.Location = New System.Drawing.Point(0, 1407)
        Me.Panel48.Name = "Panel48"
        Me.Panel48.Size = New System.Drawing.Size(1228, 52)
        Me.Panel48.TabIndex = 327
        Me.Panel48.Tag = "tag_OBS_NF"
        '
        'Panel47
        '
        Me.Panel47.Controls.Add(Me.txt_Contato)
        Me.Panel47.Controls.Add(Me.Label55)
        Me.Panel47.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel47.Location = New System.Drawing.Point(0, 1383)
        Me.Panel47.Name = "Panel47"
        Me.Panel47.Size = New System.Drawing.Size(1228, 24)
        Me.Panel47.TabIndex = 326
        Me.Panel47.Tag = "tag_Contato"
        '
        'Panel46
        '
        Me.Panel46.Controls.Add(Me.gb_Retencoes)
        Me.Panel46.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel46.Location = New System.Drawing.Point(0, 1173)
        Me.Panel46.Name = "Panel46"
        Me.Panel46.Size = New System.Drawing.Size(1228, 210)
        Me.Panel46.TabIndex = 325
        Me.Panel46.Tag = "tag_Configuracao_Retencoes"
        '
        'Panel45
        '
        Me.Panel45.Controls.Add(Me.gb_Email)
        Me.Panel45.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel45.Location = New System.Drawing.Point(0, 1056)
        Me.Panel45.Name = "Panel45"
        Me.Panel45.Size = New System.Drawing.Size(1228, 117)
        Me.Panel45.TabIndex = 324
        Me.Panel45.Tag = "tag_Configuracao_Email"
        '
        'gb_Email
        '
        Me.gb_Email.Controls.Add(Me.Label143)
        Me.gb_Email.Controls.Add(Me.txt_Email_Boletos)
        Me.gb_Email.Controls.Add(Me.Label142)
        Me.gb_Email.Controls.Add(Me.txt_Email_Pedidos)
        Me.gb_Email.Controls.Add(Me.Label141)
        Me.gb_Email.Controls.Add(Me.txt_Email_Orcamentos)
        Me.gb_Email.Location = New System.Drawing.Point(5, 10)
        Me.gb_Email.Name = "gb_Email"
        Me.gb_Email.Size = New System.Drawing.Size(1207, 98)
        Me.gb_Email.TabIndex = 54
        Me.gb_Email.TabStop = False
        Me.gb_Email.Tag = "tag_Configuracao_Email"
        Me.gb_Email.Text = " Configurações Email "
        '
        'Label143
        '
        Me.Label143.AutoSize = True
        Me.Label143.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label143.Location = New System.Drawing.Point(74, 69)
        Me.Label143.Name = "Label143"
        Me.Label143.Size = New System.Drawing.Size(86, 13)
        Me.Label143.TabIndex = 70
        Me.Label143.Tag = "tag_Email_Boletos"
        Me.Label143.Text = "Envio de Boletos"
        '
        'txt_Email_Boletos
        '
        Me.txt_Email_Boletos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email_Boletos.Location = New System.Drawing.Point(176, 65)
        Me.txt_Email_Boletos.MaxLength = 150
        Me.txt_Email_Boletos.Name = "txt_Email_Boletos"
        Me.txt_Email_Boletos.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email_Boletos.TabIndex = 2
        Me.txt_Email_Boletos.Tag = "tag_Email_Boletos"
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label142.Location = New System.Drawing.Point(72, 45)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(88, 13)
        Me.Label142.TabIndex = 68
        Me.Label142.Tag = "tag_Email_Pedidos"
        Me.Label142.Text = "Envio de Pedidos"
        '
        'txt_Email_Pedidos
        '
        Me.txt_Email_Pedidos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email_Pedidos.Location = New System.Drawing.Point(176, 41)
        Me.txt_Email_Pedidos.MaxLength = 150
        Me.txt_Email_Pedidos.Name = "txt_Email_Pedidos"
        Me.txt_Email_Pedidos.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email_Pedidos.TabIndex = 1
        Me.txt_Email_Pedidos.Tag = "tag_Email_Pedidos"
        '
        'Label141
        '
        Me.Label141.AutoSize = True
        Me.Label141.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label141.Location = New System.Drawing.Point(51, 21)
        Me.Label141.Name = "Label141"
        Me.Label141.Size = New System.Drawing.Size(109, 13)
        Me.Label141.TabIndex = 66
        Me.Label141.Tag = "tag_Email_Orcamentos"
        Me.Label141.Text = "Envio de Orçamentos"
        '
        'txt_Email_Orcamentos
        '
        Me.txt_Email_Orcamentos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email_Orcamentos.Location = New System.Drawing.Point(176, 17)
        Me.txt_Email_Orcamentos.MaxLength = 150
        Me.txt_Email_Orcamentos.Name = "txt_Email_Orcamentos"
        Me.txt_Email_Orcamentos.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email_Orcamentos.TabIndex = 0
        Me.txt_Email_Orcamentos.Tag = "tag_Email_Orcamentos"
        '
        'Panel44
        '
        Me.Panel44.Controls.Add(Me.txt_DtAbertura)
        Me.Panel44.Controls.Add(Me.Label136)
        Me.Panel44.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel44.Location = New System.Drawing.Point(0, 1032)
        Me.Panel44.Name = "Panel44"
        Me.Panel44.Size = New System.Drawing.Size(1228, 24)
        Me.Panel44.TabIndex = 323
        Me.Panel44.Tag = "tag_DtAbertura"
        '
        'txt_DtAbertura
        '
        Me.txt_DtAbertura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtAbertura.Location = New System.Drawing.Point(181, 3)
        Me.txt_DtAbertura.Name = "txt_DtAbertura"
        Me.txt_DtAbertura.Size = New System.Drawing.Size(86, 21)
        Me.txt_DtAbertura.TabIndex = 53
        Me.txt_DtAbertura.Tag = "tag_DtAbertura"
        Me.txt_DtAbertura.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label136
        '
        Me.Label136.AutoSize = True
        Me.Label136.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label136.Location = New System.Drawing.Point(89, 7)
        Me.Label136.Name = "Label136"
        Me.Label136.Size = New System.Drawing.Size(76, 13)
        Me.Label136.TabIndex = 249
        Me.Label136.Tag = "tag_DtAbertura"
        Me.Label136.Text = "Data Abertura"
        '
        'Panel43
        '
        Me.Panel43.Controls.Add(Me.txt_NrPeriodicidade_Compras)
        Me.Panel43.Controls.Add(Me.Label140)
        Me.Panel43.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel43.Location = New System.Drawing.Point(0, 1008)
        Me.Panel43.Name = "Panel43"
        Me.Panel43.Size = New System.Drawing.Size(1228, 24)
        Me.Panel43.TabIndex = 322
        Me.Panel43.Tag = "tag_NrPeriodicidade_Compras"
        '
        'txt_NrPeriodicidade_Compras
        '
        Me.txt_NrPeriodicidade_Compras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeriodicidade_Compras.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrPeriodicidade_Compras.Name = "txt_NrPeriodicidade_Compras"
        Me.txt_NrPeriodicidade_Compras.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrPeriodicidade_Compras.TabIndex = 52
        Me.txt_NrPeriodicidade_Compras.Tag = "tag_NrPeriodicidade_Compras"
        Me.txt_NrPeriodicidade_Compras.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label140
        '
        Me.Label140.AutoSize = True
        Me.Label140.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label140.Location = New System.Drawing.Point(50, 7)
        Me.Label140.Name = "Label140"
        Me.Label140.Size = New System.Drawing.Size(115, 13)
        Me.Label140.TabIndex = 276
        Me.Label140.Tag = "tag_NrPeriodicidade_Compras"
        Me.Label140.Text = "Periodicidade Compras"
        '
        'Panel42
        '
        Me.Panel42.Controls.Add(Me.txt_NrDias_Validade_Orcamento)
        Me.Panel42.Controls.Add(Me.Label135)
        Me.Panel42.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel42.Location = New System.Drawing.Point(0, 984)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(1228, 24)
        Me.Panel42.TabIndex = 321
        Me.Panel42.Tag = "tag_NrDias_Validade_Orcamento"
        '
        'txt_NrDias_Validade_Orcamento
        '
        Me.txt_NrDias_Validade_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDias_Validade_Orcamento.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrDias_Validade_Orcamento.Name = "txt_NrDias_Validade_Orcamento"
        Me.txt_NrDias_Validade_Orcamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrDias_Validade_Orcamento.TabIndex = 51
        Me.txt_NrDias_Validade_Orcamento.Tag = "tag_NrDias_Validade_Orcamento"
        Me.txt_NrDias_Validade_Orcamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label135
        '
        Me.Label135.AutoSize = True
        Me.Label135.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label135.Location = New System.Drawing.Point(39, 7)
        Me.Label135.Name = "Label135"
        Me.Label135.Size = New System.Drawing.Size(126, 13)
        Me.Label135.TabIndex = 272
        Me.Label135.Tag = "tag_NrDias_Validade_Orcamento"
        Me.Label135.Text = "Dias Validade Orçamento"
        '
        'Panel41
        '
        Me.Panel41.Controls.Add(Me.txt_NrDiasLibera_Venda)
        Me.Panel41.Controls.Add(Me.Label130)
        Me.Panel41.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel41.Location = New System.Drawing.Point(0, 960)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(1228, 24)
        Me.Panel41.TabIndex = 320
        Me.Panel41.Tag = "tag_NrDiasLibera_Venda"
        '
        'Panel40
        '
        Me.Panel40.Controls.Add(Me.txt_NrMelhor_Dia)
        Me.Panel40.Controls.Add(Me.Label54)
        Me.Panel40.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel40.Location = New System.Drawing.Point(0, 936)
        Me.Panel40.Name = "Panel40"
        Me.Panel40.Size = New System.Drawing.Size(1228, 24)
        Me.Panel40.TabIndex = 319
        Me.Panel40.Tag = "tag_NrMelhor_Dia"
        '
        'Panel39
        '
        Me.Panel39.Controls.Add(Me.txt_Grupo)
        Me.Panel39.Controls.Add(Me.Label61)
        Me.Panel39.Controls.Add(Me.btn_Grupo)
        Me.Panel39.Controls.Add(Me.lbl_Grupo)
        Me.Panel39.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel39.Location = New System.Drawing.Point(0, 912)
        Me.Panel39.Name = "Panel39"
        Me.Panel39.Size = New System.Drawing.Size(1228, 24)
        Me.Panel39.TabIndex = 318
        Me.Panel39.Tag = "tag_Grupo"
        '
        'Panel38
        '
        Me.Panel38.Controls.Add(Me.txt_Atividade)
        Me.Panel38.Controls.Add(Me.Label36)
        Me.Panel38.Controls.Add(Me.btn_Atividade)
        Me.Panel38.Controls.Add(Me.lbl_Atividade)
        Me.Panel38.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel38.Location = New System.Drawing.Point(0, 888)
        Me.Panel38.Name = "Panel38"
        Me.Panel38.Size = New System.Drawing.Size(1228, 24)
        Me.Panel38.TabIndex = 317
        Me.Panel38.Tag = "tag_Atividade"
        '
        'Panel37
        '
        Me.Panel37.Controls.Add(Me.txt_Origem)
        Me.Panel37.Controls.Add(Me.Label20)
        Me.Panel37.Controls.Add(Me.btn_Origem)
        Me.Panel37.Controls.Add(Me.lbl_Origem)
        Me.Panel37.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel37.Location = New System.Drawing.Point(0, 864)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(1228, 24)
        Me.Panel37.TabIndex = 316
        Me.Panel37.Tag = "tag_Origem"
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.txt_Regiao)
        Me.Panel36.Controls.Add(Me.Label21)
        Me.Panel36.Controls.Add(Me.btn_Regiao)
        Me.Panel36.Controls.Add(Me.lbl_Regiao)
        Me.Panel36.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel36.Location = New System.Drawing.Point(0, 840)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(1228, 24)
        Me.Panel36.TabIndex = 315
        Me.Panel36.Tag = "tag_Regiao"
        '
        'Panel35
        '
        Me.Panel35.Controls.Add(Me.txt_Classificacao)
        Me.Panel35.Controls.Add(Me.Label59)
        Me.Panel35.Controls.Add(Me.btn_Classificacao)
        Me.Panel35.Controls.Add(Me.lbl_Classificacao)
        Me.Panel35.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel35.Location = New System.Drawing.Point(0, 816)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(1228, 24)
        Me.Panel35.TabIndex = 314
        Me.Panel35.Tag = "tag_Classificacao"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.txt_Tipo)
        Me.Panel34.Controls.Add(Me.Label58)
        Me.Panel34.Controls.Add(Me.btn_Tipo)
        Me.Panel34.Controls.Add(Me.lbl_Tipo)
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel34.Location = New System.Drawing.Point(0, 792)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(1228, 24)
        Me.Panel34.TabIndex = 313
        Me.Panel34.Tag = "tag_Tipo"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.txt_Email_Ordem_Compra)
        Me.Panel33.Controls.Add(Me.Label72)
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel33.Location = New System.Drawing.Point(0, 768)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(1228, 24)
        Me.Panel33.TabIndex = 312
        Me.Panel33.Tag = "tag_Email_Ordem_Compra"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.txt_Email)
        Me.Panel32.Controls.Add(Me.Label22)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(0, 744)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(1228, 24)
        Me.Panel32.TabIndex = 311
        Me.Panel32.Tag = "tag_Email"
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.txt_Site)
        Me.Panel31.Controls.Add(Me.Label23)
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel31.Location = New System.Drawing.Point(0, 720)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(1228, 24)
        Me.Panel31.TabIndex = 310
        Me.Panel31.Tag = "tag_Site"
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.txt_Celular)
        Me.Panel30.Controls.Add(Me.Label24)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel30.Location = New System.Drawing.Point(0, 696)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(1228, 24)
        Me.Panel30.TabIndex = 309
        Me.Panel30.Tag = "tag_Celular"
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.txt_DDD_Celular)
        Me.Panel29.Controls.Add(Me.Label5)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel29.Location = New System.Drawing.Point(0, 672)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(1228, 24)
        Me.Panel29.TabIndex = 308
        Me.Panel29.Tag = "tag_DDD_Celular"
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.txt_Fax)
        Me.Panel28.Controls.Add(Me.Label25)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 648)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(1228, 24)
        Me.Panel28.TabIndex = 307
        Me.Panel28.Tag = "tag_Fax"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.txt_DDD_Fax)
        Me.Panel27.Controls.Add(Me.Label4)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Location = New System.Drawing.Point(0, 624)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(1228, 24)
        Me.Panel27.TabIndex = 306
        Me.Panel27.Tag = "tag_DDD_Fax"
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.txt_Telefone)
        Me.Panel26.Controls.Add(Me.Label26)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 600)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(1228, 24)
        Me.Panel26.TabIndex = 305
        Me.Panel26.Tag = "tag_Telefone"
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.txt_DDD)
        Me.Panel25.Controls.Add(Me.Label27)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 576)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(1228, 24)
        Me.Panel25.TabIndex = 304
        Me.Panel25.Tag = "tag_DDD"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.txt_Suframa)
        Me.Panel24.Controls.Add(Me.Label19)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel24.Location = New System.Drawing.Point(0, 552)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(1228, 24)
        Me.Panel24.TabIndex = 303
        Me.Panel24.Tag = "tag_Suframa"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.txt_DtRegistro_Junta)
        Me.Panel23.Controls.Add(Me.Label116)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 528)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(1228, 24)
        Me.Panel23.TabIndex = 302
        Me.Panel23.Tag = "tag_DtRegistro_Junta"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.txt_NrRegistro_Junta)
        Me.Panel22.Controls.Add(Me.Label118)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel22.Location = New System.Drawing.Point(0, 504)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(1228, 24)
        Me.Panel22.TabIndex = 301
        Me.Panel22.Tag = "tag_NrRegistro_Junta"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txt_IE_Subs_Tributario)
        Me.Panel21.Controls.Add(Me.Label11)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 480)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(1228, 24)
        Me.Panel21.TabIndex = 300
        Me.Panel21.Tag = "tag_IE_Subs_Tributario"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.txt_InscMunicipal)
        Me.Panel20.Controls.Add(Me.Label29)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Location = New System.Drawing.Point(0, 456)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(1228, 24)
        Me.Panel20.TabIndex = 299
        Me.Panel20.Tag = "tag_InscMunicipal"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.txt_IEProdutor_Rural)
        Me.Panel19.Controls.Add(Me.lab_IEProdutor_Rural)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 432)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(1228, 24)
        Me.Panel19.TabIndex = 298
        Me.Panel19.Tag = "tag_IEProdutor_Rural"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.cmb_ContruinteICMSRegimeEspecial)
        Me.Panel18.Controls.Add(Me.Label137)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 408)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(1228, 24)
        Me.Panel18.TabIndex = 297
        Me.Panel18.Tag = "tag_ContruinteICMSRegimeEspecial"
        '
        'cmb_ContruinteICMSRegimeEspecial
        '
        Me.cmb_ContruinteICMSRegimeEspecial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ContruinteICMSRegimeEspecial.FormattingEnabled = True
        Me.cmb_ContruinteICMSRegimeEspecial.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_ContruinteICMSRegimeEspecial.Location = New System.Drawing.Point(181, 3)
        Me.cmb_ContruinteICMSRegimeEspecial.Name = "cmb_ContruinteICMSRegimeEspecial"
        Me.cmb_ContruinteICMSRegimeEspecial.Size = New System.Drawing.Size(60, 21)
        Me.cmb_ContruinteICMSRegimeEspecial.TabIndex = 21
        Me.cmb_ContruinteICMSRegimeEspecial.Tag = "tag_ContruinteICMSRegimeEspecial"
        '
        'Label137
        '
        Me.Label137.AutoSize = True
    End Sub

End Class
