Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Me.txt_Profissao_Conjuge.Name = "txt_Profissao_Conjuge"
        Me.txt_Profissao_Conjuge.Size = New System.Drawing.Size(335, 21)
        Me.txt_Profissao_Conjuge.TabIndex = 2
        Me.txt_Profissao_Conjuge.Tag = "tag_Profissao_Conjuge"
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.Location = New System.Drawing.Point(105, 72)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(51, 13)
        Me.Label87.TabIndex = 194
        Me.Label87.Tag = "tag_Profissao_Conjuge"
        Me.Label87.Text = "Profissão"
        '
        'txt_Empresa_Conjuge
        '
        Me.txt_Empresa_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa_Conjuge.Location = New System.Drawing.Point(172, 92)
        Me.txt_Empresa_Conjuge.MaxLength = 50
        Me.txt_Empresa_Conjuge.Name = "txt_Empresa_Conjuge"
        Me.txt_Empresa_Conjuge.Size = New System.Drawing.Size(335, 21)
        Me.txt_Empresa_Conjuge.TabIndex = 3
        Me.txt_Empresa_Conjuge.Tag = "tag_EmpresaTrabalho_Conjuge"
        '
        'Label88
        '
        Me.Label88.AutoSize = True
        Me.Label88.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label88.Location = New System.Drawing.Point(63, 96)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(93, 13)
        Me.Label88.TabIndex = 196
        Me.Label88.Tag = "tag_EmpresaTrabalho_Conjuge"
        Me.Label88.Text = "Empresa Trabalho"
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label89.Location = New System.Drawing.Point(59, 168)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(97, 13)
        Me.Label89.TabIndex = 198
        Me.Label89.Tag = "tag_Endereco_Trabalho_Conjuge"
        Me.Label89.Text = "Endereço Trabalho"
        '
        'txt_Endereco_Trabalho_Conjuge
        '
        Me.txt_Endereco_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 164)
        Me.txt_Endereco_Trabalho_Conjuge.MaxLength = 60
        Me.txt_Endereco_Trabalho_Conjuge.Name = "txt_Endereco_Trabalho_Conjuge"
        Me.txt_Endereco_Trabalho_Conjuge.Size = New System.Drawing.Size(532, 21)
        Me.txt_Endereco_Trabalho_Conjuge.TabIndex = 7
        Me.txt_Endereco_Trabalho_Conjuge.Tag = "tag_Endereco_Trabalho_Conjuge"
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label91.Location = New System.Drawing.Point(76, 216)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(80, 13)
        Me.Label91.TabIndex = 202
        Me.Label91.Tag = "tag_Bairro_Conjuge"
        Me.Label91.Text = "Bairro Trabalho"
        '
        'txt_Bairro_Trabalho_Conjuge
        '
        Me.txt_Bairro_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 212)
        Me.txt_Bairro_Trabalho_Conjuge.MaxLength = 40
        Me.txt_Bairro_Trabalho_Conjuge.Name = "txt_Bairro_Trabalho_Conjuge"
        Me.txt_Bairro_Trabalho_Conjuge.Size = New System.Drawing.Size(335, 21)
        Me.txt_Bairro_Trabalho_Conjuge.TabIndex = 9
        Me.txt_Bairro_Trabalho_Conjuge.Tag = "tag_Bairro_Conjuge"
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label90.Location = New System.Drawing.Point(39, 192)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(117, 13)
        Me.Label90.TabIndex = 201
        Me.Label90.Tag = "tag_Complemento_Cobranca"
        Me.Label90.Text = "Complemento Trabalho"
        '
        'txt_Complemento_Trabalho_Conjuge
        '
        Me.txt_Complemento_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complemento_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 188)
        Me.txt_Complemento_Trabalho_Conjuge.MaxLength = 50
        Me.txt_Complemento_Trabalho_Conjuge.Name = "txt_Complemento_Trabalho_Conjuge"
        Me.txt_Complemento_Trabalho_Conjuge.Size = New System.Drawing.Size(158, 21)
        Me.txt_Complemento_Trabalho_Conjuge.TabIndex = 8
        Me.txt_Complemento_Trabalho_Conjuge.Tag = "tag_Complemento_Conjuge"
        '
        'txt_Cidade_Trabalho_Conjuge
        '
        Me.txt_Cidade_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 140)
        Me.txt_Cidade_Trabalho_Conjuge.Name = "txt_Cidade_Trabalho_Conjuge"
        Me.txt_Cidade_Trabalho_Conjuge.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cidade_Trabalho_Conjuge.TabIndex = 5
        Me.txt_Cidade_Trabalho_Conjuge.Tag = "tag_Cidade_Trabalho_Conjuge"
        Me.txt_Cidade_Trabalho_Conjuge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label93.Location = New System.Drawing.Point(71, 144)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(85, 13)
        Me.Label93.TabIndex = 206
        Me.Label93.Tag = "tag_Cidade_Trabalho_Conjuge"
        Me.Label93.Text = "Cidade Trabalho"
        '
        'btn_Cidade_Trabalho_Conjuge
        '
        Me.btn_Cidade_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cidade_Trabalho_Conjuge.Location = New System.Drawing.Point(233, 139)
        Me.btn_Cidade_Trabalho_Conjuge.Name = "btn_Cidade_Trabalho_Conjuge"
        Me.btn_Cidade_Trabalho_Conjuge.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cidade_Trabalho_Conjuge.TabIndex = 6
        Me.btn_Cidade_Trabalho_Conjuge.TabStop = False
        Me.btn_Cidade_Trabalho_Conjuge.Tag = "tag_Cidade_Trabalho_Conjuge"
        Me.btn_Cidade_Trabalho_Conjuge.Text = "..."
        Me.btn_Cidade_Trabalho_Conjuge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cidade_Trabalho_Conjuge.UseVisualStyleBackColor = True
        '
        'lbl_Cidade_Trabalho_Conjuge
        '
        Me.lbl_Cidade_Trabalho_Conjuge.AutoSize = True
        Me.lbl_Cidade_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cidade_Trabalho_Conjuge.Location = New System.Drawing.Point(260, 144)
        Me.lbl_Cidade_Trabalho_Conjuge.Name = "lbl_Cidade_Trabalho_Conjuge"
        Me.lbl_Cidade_Trabalho_Conjuge.Size = New System.Drawing.Size(165, 13)
        Me.lbl_Cidade_Trabalho_Conjuge.TabIndex = 205
        Me.lbl_Cidade_Trabalho_Conjuge.Tag = ""
        Me.lbl_Cidade_Trabalho_Conjuge.Text = "CIDADE TRABALHO CONJUGE"
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label94.Location = New System.Drawing.Point(87, 120)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(69, 13)
        Me.Label94.TabIndex = 119
        Me.Label94.Tag = "tag_CEP_Trabalho_Conjuge"
        Me.Label94.Text = "CEP Trabaho"
        '
        'txt_CEP_Trabalho_Conjuge
        '
        Me.txt_CEP_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CEP_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 116)
        Me.txt_CEP_Trabalho_Conjuge.MaxLength = 8
        Me.txt_CEP_Trabalho_Conjuge.Name = "txt_CEP_Trabalho_Conjuge"
        Me.txt_CEP_Trabalho_Conjuge.Size = New System.Drawing.Size(60, 21)
        Me.txt_CEP_Trabalho_Conjuge.TabIndex = 4
        Me.txt_CEP_Trabalho_Conjuge.Tag = "tag_CEP_Trabalho_Conjuge"
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label101.Location = New System.Drawing.Point(130, 384)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(26, 13)
        Me.Label101.TabIndex = 220
        Me.Label101.Tag = "tag_CPF_Conjuge"
        Me.Label101.Text = "CPF"
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label95.Location = New System.Drawing.Point(86, 240)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(70, 13)
        Me.Label95.TabIndex = 208
        Me.Label95.Tag = "tag_DtAdmissao_Conjuge"
        Me.Label95.Text = "Dt. Admissão"
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label100.Location = New System.Drawing.Point(135, 360)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(21, 13)
        Me.Label100.TabIndex = 218
        Me.Label100.Tag = "tag_RG_Conjuge"
        Me.Label100.Text = "RG"
        '
        'txt_DtAdmissao_Conjuge
        '
        Me.txt_DtAdmissao_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtAdmissao_Conjuge.Location = New System.Drawing.Point(172, 236)
        Me.txt_DtAdmissao_Conjuge.MaxLength = 10
        Me.txt_DtAdmissao_Conjuge.Name = "txt_DtAdmissao_Conjuge"
        Me.txt_DtAdmissao_Conjuge.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtAdmissao_Conjuge.TabIndex = 10
        Me.txt_DtAdmissao_Conjuge.Tag = "tag_DtAdmissao_Conjuge"
        Me.txt_DtAdmissao_Conjuge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_RG_Conjuge
        '
        Me.txt_RG_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RG_Conjuge.Location = New System.Drawing.Point(172, 356)
        Me.txt_RG_Conjuge.MaxLength = 20
        Me.txt_RG_Conjuge.Name = "txt_RG_Conjuge"
        Me.txt_RG_Conjuge.Size = New System.Drawing.Size(85, 21)
        Me.txt_RG_Conjuge.TabIndex = 15
        Me.txt_RG_Conjuge.Tag = "tag_RG_Conjuge"
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label97.Location = New System.Drawing.Point(83, 264)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(73, 13)
        Me.Label97.TabIndex = 211
        Me.Label97.Tag = "tag_DDD_Trabalho_Conjuge"
        Me.Label97.Text = "DDD Trabalho"
        '
        'txt_VlSalario_Conjuge
        '
        Me.txt_VlSalario_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlSalario_Conjuge.Location = New System.Drawing.Point(172, 332)
        Me.txt_VlSalario_Conjuge.MaxLength = 9
        Me.txt_VlSalario_Conjuge.Name = "txt_VlSalario_Conjuge"
        Me.txt_VlSalario_Conjuge.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlSalario_Conjuge.TabIndex = 14
        Me.txt_VlSalario_Conjuge.Tag = "tag_VlSalario_Conjute"
        Me.txt_VlSalario_Conjuge.Text = "0,00"
        Me.txt_VlSalario_Conjuge.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_NrDDD_Trabalho_Conjuge
        '
        Me.txt_NrDDD_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDDD_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 260)
        Me.txt_NrDDD_Trabalho_Conjuge.MaxLength = 2
        Me.txt_NrDDD_Trabalho_Conjuge.Name = "txt_NrDDD_Trabalho_Conjuge"
        Me.txt_NrDDD_Trabalho_Conjuge.Size = New System.Drawing.Size(42, 21)
        Me.txt_NrDDD_Trabalho_Conjuge.TabIndex = 11
        Me.txt_NrDDD_Trabalho_Conjuge.Tag = "tag_DDD_Trabalho_Conjuge"
        '
        'Label99
        '
        Me.Label99.AutoSize = True
        Me.Label99.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label99.Location = New System.Drawing.Point(117, 336)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(39, 13)
        Me.Label99.TabIndex = 216
        Me.Label99.Tag = "tag_VlSalario_Conjute"
        Me.Label99.Text = "Sálario"
        '
        'txt_Telefone_Trabalho_Conjuge
        '
        Me.txt_Telefone_Trabalho_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone_Trabalho_Conjuge.Location = New System.Drawing.Point(172, 284)
        Me.txt_Telefone_Trabalho_Conjuge.MaxLength = 11
        Me.txt_Telefone_Trabalho_Conjuge.Name = "txt_Telefone_Trabalho_Conjuge"
        Me.txt_Telefone_Trabalho_Conjuge.Size = New System.Drawing.Size(83, 21)
        Me.txt_Telefone_Trabalho_Conjuge.TabIndex = 12
        Me.txt_Telefone_Trabalho_Conjuge.Tag = "tag_Telefone_Trabalho_Conjuge"
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label98.Location = New System.Drawing.Point(125, 312)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(31, 13)
        Me.Label98.TabIndex = 214
        Me.Label98.Tag = "tag_Email_Conjuge"
        Me.Label98.Text = "Email"
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label96.Location = New System.Drawing.Point(62, 288)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(94, 13)
        Me.Label96.TabIndex = 212
        Me.Label96.Tag = "tag_Telefone_Trabalho_Conjuge"
        Me.Label96.Text = "Telefone Trabalho"
        '
        'txt_Email_Conjuge
        '
        Me.txt_Email_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email_Conjuge.Location = New System.Drawing.Point(172, 308)
        Me.txt_Email_Conjuge.MaxLength = 150
        Me.txt_Email_Conjuge.Name = "txt_Email_Conjuge"
        Me.txt_Email_Conjuge.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email_Conjuge.TabIndex = 13
        Me.txt_Email_Conjuge.Tag = "tag_Email_Conjuge"
        '
        'lkb_Consulta_Site_Simples_Nacional
        '
        Me.lkb_Consulta_Site_Simples_Nacional.AutoSize = True
        Me.lkb_Consulta_Site_Simples_Nacional.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lkb_Consulta_Site_Simples_Nacional.Location = New System.Drawing.Point(409, 7)
        Me.lkb_Consulta_Site_Simples_Nacional.Name = "lkb_Consulta_Site_Simples_Nacional"
        Me.lkb_Consulta_Site_Simples_Nacional.Size = New System.Drawing.Size(247, 13)
        Me.lkb_Consulta_Site_Simples_Nacional.TabIndex = 17
        Me.lkb_Consulta_Site_Simples_Nacional.TabStop = True
        Me.lkb_Consulta_Site_Simples_Nacional.Tag = "tag_Tributacao"
        Me.lkb_Consulta_Site_Simples_Nacional.Text = "Link para consulta se optantes do simples nacional"
        '
        'cmb_Tributacao
        '
        Me.cmb_Tributacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Tributacao.FormattingEnabled = True
        Me.cmb_Tributacao.Items.AddRange(New Object() {"1-A definir", "2-Lucro Real", "3-Presumido", "4-Simples", "5-MEI - Micro Empreendedor Individual"})
        Me.cmb_Tributacao.Location = New System.Drawing.Point(181, 3)
        Me.cmb_Tributacao.Name = "cmb_Tributacao"
        Me.cmb_Tributacao.Size = New System.Drawing.Size(224, 21)
        Me.cmb_Tributacao.TabIndex = 16
        Me.cmb_Tributacao.Tag = "tag_Tributacao"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(107, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 199
        Me.Label8.Tag = "tag_Tributacao"
        Me.Label8.Text = "Tributação"
        '
        'txt_DDD_Celular
        '
        Me.txt_DDD_Celular.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DDD_Celular.Location = New System.Drawing.Point(181, 3)
        Me.txt_DDD_Celular.MaxLength = 2
        Me.txt_DDD_Celular.Name = "txt_DDD_Celular"
        Me.txt_DDD_Celular.Size = New System.Drawing.Size(42, 21)
        Me.txt_DDD_Celular.TabIndex = 32
        Me.txt_DDD_Celular.Tag = "tag_DDD_Celular"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(101, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 197
        Me.Label5.Tag = "tag_DDD_Celular"
        Me.Label5.Text = "DDD Celular"
        '
        'txt_DDD_Fax
        '
        Me.txt_DDD_Fax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DDD_Fax.Location = New System.Drawing.Point(181, 3)
        Me.txt_DDD_Fax.MaxLength = 2
        Me.txt_DDD_Fax.Name = "txt_DDD_Fax"
        Me.txt_DDD_Fax.Size = New System.Drawing.Size(42, 21)
        Me.txt_DDD_Fax.TabIndex = 30
        Me.txt_DDD_Fax.Tag = "tag_DDD_Fax"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(116, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 195
        Me.Label4.Tag = "tag_DDD_Fax"
        Me.Label4.Text = "DDD Fax"
        '
        'txt_Codigo
        '
        Me.txt_Codigo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo.Location = New System.Drawing.Point(179, 23)
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Codigo.TabIndex = 1
        '
        'txt_IEProdutor_Rural
        '
        Me.txt_IEProdutor_Rural.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_IEProdutor_Rural.Location = New System.Drawing.Point(181, 3)
        Me.txt_IEProdutor_Rural.MaxLength = 25
        Me.txt_IEProdutor_Rural.Name = "txt_IEProdutor_Rural"
        Me.txt_IEProdutor_Rural.Size = New System.Drawing.Size(158, 21)
        Me.txt_IEProdutor_Rural.TabIndex = 22
        Me.txt_IEProdutor_Rural.Tag = "tag_IEProdutor_Rural"
        '
        'lab_IEProdutor_Rural
        '
        Me.lab_IEProdutor_Rural.AutoSize = True
        Me.lab_IEProdutor_Rural.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_IEProdutor_Rural.Location = New System.Drawing.Point(70, 5)
        Me.lab_IEProdutor_Rural.Name = "lab_IEProdutor_Rural"
        Me.lab_IEProdutor_Rural.Size = New System.Drawing.Size(95, 13)
        Me.lab_IEProdutor_Rural.TabIndex = 193
        Me.lab_IEProdutor_Rural.Tag = "tag_IEProdutor_Rural"
        Me.lab_IEProdutor_Rural.Text = "Inscrição Produtor"
        '
        'cmb_IsentoPISCOFINS
        '
        Me.cmb_IsentoPISCOFINS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_IsentoPISCOFINS.FormattingEnabled = True
        Me.cmb_IsentoPISCOFINS.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_IsentoPISCOFINS.Location = New System.Drawing.Point(181, 3)
        Me.cmb_IsentoPISCOFINS.Name = "cmb_IsentoPISCOFINS"
        Me.cmb_IsentoPISCOFINS.Size = New System.Drawing.Size(60, 21)
        Me.cmb_IsentoPISCOFINS.TabIndex = 13
        Me.cmb_IsentoPISCOFINS.Tag = "tag_IsentoPISCOFINS"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.Location = New System.Drawing.Point(77, 7)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(88, 13)
        Me.Label76.TabIndex = 189
        Me.Label76.Tag = "tag_IsentoPISCOFINS"
        Me.Label76.Text = "Isento Pis/Cofins"
        '
        'cmb_IsentoICMS
        '
        Me.cmb_IsentoICMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_IsentoICMS.FormattingEnabled = True
        Me.cmb_IsentoICMS.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_IsentoICMS.Location = New System.Drawing.Point(181, 3)
        Me.cmb_IsentoICMS.Name = "cmb_IsentoICMS"
        Me.cmb_IsentoICMS.Size = New System.Drawing.Size(60, 21)
        Me.cmb_IsentoICMS.TabIndex = 14
        Me.cmb_IsentoICMS.Tag = "tag_IsentoICMS"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(102, 7)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(63, 13)
        Me.Label77.TabIndex = 188
        Me.Label77.Tag = "tag_IsentoICMS"
        Me.Label77.Text = "Isento Icms"
        '
        'cmb_ExigeOC
        '
        Me.cmb_ExigeOC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ExigeOC.FormattingEnabled = True
        Me.cmb_ExigeOC.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_ExigeOC.Location = New System.Drawing.Point(181, 3)
        Me.cmb_ExigeOC.Name = "cmb_ExigeOC"
        Me.cmb_ExigeOC.Size = New System.Drawing.Size(60, 21)
        Me.cmb_ExigeOC.TabIndex = 12
        Me.cmb_ExigeOC.Tag = "tag_ExigeOC"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(9, 6)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(156, 13)
        Me.Label75.TabIndex = 185
        Me.Label75.Tag = "tag_ExigeOC"
        Me.Label75.Text = "Exige Ordem de Compra Venda"
        '
        'cmb_Produtor
        '
        Me.cmb_Produtor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Produtor.FormattingEnabled = True
        Me.cmb_Produtor.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Produtor.Location = New System.Drawing.Point(181, 3)
        Me.cmb_Produtor.Name = "cmb_Produtor"
        Me.cmb_Produtor.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Produtor.TabIndex = 18
        Me.cmb_Produtor.Tag = "tag_Produtor"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.Location = New System.Drawing.Point(88, 7)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(77, 13)
        Me.Label57.TabIndex = 183
        Me.Label57.Tag = "tag_Produtor"
        Me.Label57.Text = "Produtor Rural"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.Location = New System.Drawing.Point(59, 6)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(106, 13)
        Me.Label72.TabIndex = 181
        Me.Label72.Tag = "tag_Email_Ordem_Compra"
        Me.Label72.Text = "Email Ordem Compra"
        '
        'txt_Email_Ordem_Compra
        '
        Me.txt_Email_Ordem_Compra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email_Ordem_Compra.Location = New System.Drawing.Point(181, 3)
        Me.txt_Email_Ordem_Compra.Name = "txt_Email_Ordem_Compra"
        Me.txt_Email_Ordem_Compra.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email_Ordem_Compra.TabIndex = 36
        Me.txt_Email_Ordem_Compra.Tag = "tag_Email_Ordem_Compra"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.Location = New System.Drawing.Point(20, 5)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(140, 13)
        Me.Label71.TabIndex = 179
        Me.Label71.Tag = "tag_OBS_NF"
        Me.Label71.Text = "Observações na Nota Fiscal"
        '
        'txt_OBS_NF
        '
        Me.txt_OBS_NF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS_NF.Location = New System.Drawing.Point(181, 2)
        Me.txt_OBS_NF.MaxLength = 500
        Me.txt_OBS_NF.Multiline = True
        Me.txt_OBS_NF.Name = "txt_OBS_NF"
        Me.txt_OBS_NF.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS_NF.Size = New System.Drawing.Size(621, 50)
        Me.txt_OBS_NF.TabIndex = 57
        Me.txt_OBS_NF.Tag = "tag_OBS_NF"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label74)
        Me.GroupBox1.Controls.Add(Me.cmb_Enviar_Boleto_PDF)
        Me.GroupBox1.Controls.Add(Me.cmb_Enviar_Danfe_PDF)
        Me.GroupBox1.Controls.Add(Me.Label73)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1207, 76)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "tag_Enviar_Email_Automaticamente"
        Me.GroupBox1.Text = " Enviar Automáticamente na Emissão da Nota Fiscal [Email] "
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(102, 48)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(59, 13)
        Me.Label74.TabIndex = 186
        Me.Label74.Tag = "tag_Enviar_Boleto_PDF"
        Me.Label74.Text = "PDF Boleto"
        '
        'cmb_Enviar_Boleto_PDF
        '
        Me.cmb_Enviar_Boleto_PDF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Enviar_Boleto_PDF.FormattingEnabled = True
        Me.cmb_Enviar_Boleto_PDF.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Enviar_Boleto_PDF.Location = New System.Drawing.Point(176, 44)
        Me.cmb_Enviar_Boleto_PDF.Name = "cmb_Enviar_Boleto_PDF"
        Me.cmb_Enviar_Boleto_PDF.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Enviar_Boleto_PDF.TabIndex = 1
        Me.cmb_Enviar_Boleto_PDF.Tag = "tag_Enviar_Boleto_PDF"
        '
        'cmb_Enviar_Danfe_PDF
        '
        Me.cmb_Enviar_Danfe_PDF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Enviar_Danfe_PDF.FormattingEnabled = True
        Me.cmb_Enviar_Danfe_PDF.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Enviar_Danfe_PDF.Location = New System.Drawing.Point(176, 20)
        Me.cmb_Enviar_Danfe_PDF.Name = "cmb_Enviar_Danfe_PDF"
        Me.cmb_Enviar_Danfe_PDF.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Enviar_Danfe_PDF.TabIndex = 0
        Me.cmb_Enviar_Danfe_PDF.Tag = "tag_Enviar_Danfe_PDF"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(103, 24)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(58, 13)
        Me.Label73.TabIndex = 184
        Me.Label73.Tag = "tag_Enviar_Danfe_PDF"
        Me.Label73.Text = "PDF Danfe"
        '
        'txt_Comentarios
        '
        Me.txt_Comentarios.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Comentarios.Location = New System.Drawing.Point(181, 3)
        Me.txt_Comentarios.MaxLength = 5000
        Me.txt_Comentarios.Multiline = True
        Me.txt_Comentarios.Name = "txt_Comentarios"
        Me.txt_Comentarios.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Comentarios.Size = New System.Drawing.Size(621, 89)
        Me.txt_Comentarios.TabIndex = 59
        Me.txt_Comentarios.Tag = "tag_Comentarios"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(93, 6)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(67, 13)
        Me.Label62.TabIndex = 177
        Me.Label62.Tag = "tag_Comentarios"
        Me.Label62.Text = "Comentários"
        '
        'gb_Endereco_Entrega
        '
        Me.gb_Endereco_Entrega.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_Endereco_Entrega.Controls.Add(Me.lkb_Endereco_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.lbl_Cidade_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.btn_Cidade_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label63)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Cidade_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_CEP_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label64)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Endereco_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label65)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Numero_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label66)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Letra_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label67)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_CxPostal_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label68)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Complemento_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label69)
        Me.gb_Endereco_Entrega.Controls.Add(Me.txt_Bairro_Entrega)
        Me.gb_Endereco_Entrega.Controls.Add(Me.Label70)
        Me.gb_Endereco_Entrega.Location = New System.Drawing.Point(5, 7)
        Me.gb_Endereco_Entrega.Name = "gb_Endereco_Entrega"
        Me.gb_Endereco_Entrega.Size = New System.Drawing.Size(1207, 222)
        Me.gb_Endereco_Entrega.TabIndex = 64
        Me.gb_Endereco_Entrega.TabStop = False
        Me.gb_Endereco_Entrega.Tag = "tag_Endereco_Entrega"
        Me.gb_Endereco_Entrega.Text = " Endereço para Entrega"
        '
        'lkb_Endereco_Entrega
        '
        Me.lkb_Endereco_Entrega.AutoSize = True
        Me.lkb_Endereco_Entrega.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lkb_Endereco_Entrega.Location = New System.Drawing.Point(242, 23)
        Me.lkb_Endereco_Entrega.Name = "lkb_Endereco_Entrega"
        Me.lkb_Endereco_Entrega.Size = New System.Drawing.Size(249, 13)
        Me.lkb_Endereco_Entrega.TabIndex = 1
        Me.lkb_Endereco_Entrega.TabStop = True
        Me.lkb_Endereco_Entrega.Text = "Endereço de Entrega Igual ao Endereço do Cliente"
        '
        'lbl_Cidade_Entrega
        '
        Me.lbl_Cidade_Entrega.AutoSize = True
        Me.lbl_Cidade_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cidade_Entrega.Location = New System.Drawing.Point(263, 47)
        Me.lbl_Cidade_Entrega.Name = "lbl_Cidade_Entrega"
        Me.lbl_Cidade_Entrega.Size = New System.Drawing.Size(49, 13)
        Me.lbl_Cidade_Entrega.TabIndex = 117
        Me.lbl_Cidade_Entrega.Text = "CIDADE"
        '
        'btn_Cidade_Entrega
        '
        Me.btn_Cidade_Entrega.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cidade_Entrega.Location = New System.Drawing.Point(236, 42)
        Me.btn_Cidade_Entrega.Name = "btn_Cidade_Entrega"
        Me.btn_Cidade_Entrega.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cidade_Entrega.TabIndex = 3
        Me.btn_Cidade_Entrega.TabStop = False
        Me.btn_Cidade_Entrega.Tag = "tag_Cidade_Entrega"
        Me.btn_Cidade_Entrega.Text = "..."
        Me.btn_Cidade_Entrega.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cidade_Entrega.UseVisualStyleBackColor = True
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(79, 47)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(81, 13)
        Me.Label63.TabIndex = 116
        Me.Label63.Tag = "tag_Cidade_Entrega"
        Me.Label63.Text = "Cidade Entrega"
        '
        'txt_Cidade_Entrega
        '
        Me.txt_Cidade_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade_Entrega.Location = New System.Drawing.Point(176, 43)
        Me.txt_Cidade_Entrega.Name = "txt_Cidade_Entrega"
        Me.txt_Cidade_Entrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cidade_Entrega.TabIndex = 2
        Me.txt_Cidade_Entrega.Tag = "tag_Cidade_Entrega"
        Me.txt_Cidade_Entrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_CEP_Entrega
        '
        Me.txt_CEP_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CEP_Entrega.Location = New System.Drawing.Point(176, 19)
        Me.txt_CEP_Entrega.MaxLength = 8
        Me.txt_CEP_Entrega.Name = "txt_CEP_Entrega"
        Me.txt_CEP_Entrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_CEP_Entrega.TabIndex = 0
        Me.txt_CEP_Entrega.Tag = "tag_CEP_Entrega"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(93, 23)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(67, 13)
        Me.Label64.TabIndex = 109
        Me.Label64.Tag = "tag_CEP_Entrega"
        Me.Label64.Text = "CEP Entrega"
        '
        'txt_Endereco_Entrega
        '
        Me.txt_Endereco_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco_Entrega.Location = New System.Drawing.Point(176, 67)
        Me.txt_Endereco_Entrega.MaxLength = 60
        Me.txt_Endereco_Entrega.Name = "txt_Endereco_Entrega"
        Me.txt_Endereco_Entrega.Size = New System.Drawing.Size(532, 21)
        Me.txt_Endereco_Entrega.TabIndex = 4
        Me.txt_Endereco_Entrega.Tag = "tag_Endereco_Entrega"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.Location = New System.Drawing.Point(67, 71)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(93, 13)
        Me.Label65.TabIndex = 110
        Me.Label65.Tag = "tag_Endereco_Entrega"
        Me.Label65.Text = "Endereço Entrega"
        '
        'txt_Numero_Entrega
        '
        Me.txt_Numero_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Numero_Entrega.Location = New System.Drawing.Point(176, 91)
        Me.txt_Numero_Entrega.MaxLength = 9
        Me.txt_Numero_Entrega.Name = "txt_Numero_Entrega"
        Me.txt_Numero_Entrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_Numero_Entrega.TabIndex = 5
        Me.txt_Numero_Entrega.Tag = "tag_Numero_Entrega"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.Location = New System.Drawing.Point(75, 95)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(85, 13)
        Me.Label66.TabIndex = 111
        Me.Label66.Tag = "tag_Numero_Entrega"
        Me.Label66.Text = "Número Entrega"
        '
        'txt_Letra_Entrega
        '
        Me.txt_Letra_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Letra_Entrega.Location = New System.Drawing.Point(176, 115)
        Me.txt_Letra_Entrega.MaxLength = 3
        Me.txt_Letra_Entrega.Name = "txt_Letra_Entrega"
        Me.txt_Letra_Entrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_Letra_Entrega.TabIndex = 6
        Me.txt_Letra_Entrega.Tag = "tag_Letra_Entrega"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(87, 119)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(73, 13)
        Me.Label67.TabIndex = 112
        Me.Label67.Tag = "tag_Letra_Entrega"
        Me.Label67.Text = "Letra Entrega"
        '
        'txt_CxPostal_Entrega
        '
        Me.txt_CxPostal_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CxPostal_Entrega.Location = New System.Drawing.Point(176, 139)
        Me.txt_CxPostal_Entrega.Name = "txt_CxPostal_Entrega"
        Me.txt_CxPostal_Entrega.Size = New System.Drawing.Size(60, 21)
        Me.txt_CxPostal_Entrega.TabIndex = 7
        Me.txt_CxPostal_Entrega.Tag = "tag_CxPostal_Entrega"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(53, 143)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(107, 13)
        Me.Label68.TabIndex = 113
        Me.Label68.Tag = "tag_CxPostal_Entrega"
        Me.Label68.Text = "Caixa Postal Entrega"
        '
        'txt_Complemento_Entrega
        '
        Me.txt_Complemento_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complemento_Entrega.Location = New System.Drawing.Point(176, 163)
        Me.txt_Complemento_Entrega.MaxLength = 50
        Me.txt_Complemento_Entrega.Name = "txt_Complemento_Entrega"
        Me.txt_Complemento_Entrega.Size = New System.Drawing.Size(158, 21)
        Me.txt_Complemento_Entrega.TabIndex = 8
        Me.txt_Complemento_Entrega.Tag = "tag_Complemento_Entrega"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(47, 167)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(113, 13)
        Me.Label69.TabIndex = 114
        Me.Label69.Tag = "tag_Complemento_Entrega"
        Me.Label69.Text = "Complemento Entrega"
        '
        'txt_Bairro_Entrega
        '
        Me.txt_Bairro_Entrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro_Entrega.Location = New System.Drawing.Point(176, 187)
        Me.txt_Bairro_Entrega.MaxLength = 40
        Me.txt_Bairro_Entrega.Name = "txt_Bairro_Entrega"
        Me.txt_Bairro_Entrega.Size = New System.Drawing.Size(335, 21)
        Me.txt_Bairro_Entrega.TabIndex = 9
        Me.txt_Bairro_Entrega.Tag = "tag_Bairro_Entrega"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.Location = New System.Drawing.Point(84, 191)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(76, 13)
        Me.Label70.TabIndex = 115
        Me.Label70.Tag = "tag_Bairro_Entrega"
        Me.Label70.Text = "Bairro Entrega"
        '
        'lbl_Grupo
        '
        Me.lbl_Grupo.AutoSize = True
        Me.lbl_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Grupo.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Grupo.Name = "lbl_Grupo"
        Me.lbl_Grupo.Size = New System.Drawing.Size(46, 13)
        Me.lbl_Grupo.TabIndex = 175
        Me.lbl_Grupo.Text = "GRUPO"
        '
        'btn_Grupo
        '
        Me.btn_Grupo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Grupo.Location = New System.Drawing.Point(241, 2)
        Me.btn_Grupo.Name = "btn_Grupo"
        Me.btn_Grupo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Grupo.TabIndex = 48
        Me.btn_Grupo.TabStop = False
        Me.btn_Grupo.Tag = "tag_Grupo"
        Me.btn_Grupo.Text = "..."
        Me.btn_Grupo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Grupo.UseVisualStyleBackColor = True
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(129, 7)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(36, 13)
        Me.Label61.TabIndex = 174
        Me.Label61.Tag = "tag_Grupo"
        Me.Label61.Text = "Grupo"
        '
        'txt_Grupo
        '
        Me.txt_Grupo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Grupo.Location = New System.Drawing.Point(181, 3)
        Me.txt_Grupo.Name = "txt_Grupo"
        Me.txt_Grupo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Grupo.TabIndex = 47
        Me.txt_Grupo.Tag = "tag_Grupo"
        Me.txt_Grupo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Classificacao
        '
        Me.lbl_Classificacao.AutoSize = True
        Me.lbl_Classificacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Classificacao.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Classificacao.Name = "lbl_Classificacao"
        Me.lbl_Classificacao.Size = New System.Drawing.Size(96, 13)
        Me.lbl_Classificacao.TabIndex = 170
        Me.lbl_Classificacao.Text = "CLASSIFICAÇÃO"
        '
        'btn_Classificacao
        '
        Me.btn_Classificacao.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Classificacao.Location = New System.Drawing.Point(241, 2)
        Me.btn_Classificacao.Name = "btn_Classificacao"
        Me.btn_Classificacao.Size = New System.Drawing.Size(25, 23)
        Me.btn_Classificacao.TabIndex = 40
        Me.btn_Classificacao.TabStop = False
        Me.btn_Classificacao.Tag = "tag_Classificacao"
        Me.btn_Classificacao.Text = "..."
        Me.btn_Classificacao.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Classificacao.UseVisualStyleBackColor = True
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(97, 7)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(68, 13)
        Me.Label59.TabIndex = 169
        Me.Label59.Tag = "tag_Classificacao"
        Me.Label59.Text = "Classificação"
        '
        'txt_Classificacao
        '
        Me.txt_Classificacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Classificacao.Location = New System.Drawing.Point(181, 3)
        Me.txt_Classificacao.Name = "txt_Classificacao"
        Me.txt_Classificacao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Classificacao.TabIndex = 39
        Me.txt_Classificacao.Tag = "tag_Classificacao"
        Me.txt_Classificacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tipo
        '
        Me.lbl_Tipo.AutoSize = True
        Me.lbl_Tipo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Tipo.Name = "lbl_Tipo"
        Me.lbl_Tipo.Size = New System.Drawing.Size(34, 13)
        Me.lbl_Tipo.TabIndex = 166
        Me.lbl_Tipo.Text = "TIPO"
        '
        'btn_Tipo
        '
        Me.btn_Tipo.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo.Location = New System.Drawing.Point(241, 2)
        Me.btn_Tipo.Name = "btn_Tipo"
        Me.btn_Tipo.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo.TabIndex = 38
        Me.btn_Tipo.TabStop = False
        Me.btn_Tipo.Tag = "tag_Tipo"
        Me.btn_Tipo.Text = "..."
        Me.btn_Tipo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.Location = New System.Drawing.Point(138, 7)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(27, 13)
        Me.Label58.TabIndex = 165
        Me.Label58.Tag = "tag_Tipo"
        Me.Label58.Text = "Tipo"
        '
        'txt_Tipo
        '
        Me.txt_Tipo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo.Location = New System.Drawing.Point(181, 3)
        Me.txt_Tipo.Name = "txt_Tipo"
        Me.txt_Tipo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo.TabIndex = 37
        Me.txt_Tipo.Tag = "tag_Tipo"
        Me.txt_Tipo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmb_FaturamentoBloqueado
        '
        Me.cmb_FaturamentoBloqueado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_FaturamentoBloqueado.FormattingEnabled = True
        Me.cmb_FaturamentoBloqueado.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_FaturamentoBloqueado.Location = New System.Drawing.Point(181, 3)
        Me.cmb_FaturamentoBloqueado.Name = "cmb_FaturamentoBloqueado"
        Me.cmb_FaturamentoBloqueado.Size = New System.Drawing.Size(60, 21)
        Me.cmb_FaturamentoBloqueado.TabIndex = 11
        Me.cmb_FaturamentoBloqueado.Tag = "tag_FaturamentoBloqueado"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(39, 7)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(126, 13)
        Me.Label56.TabIndex = 162
        Me.Label56.Tag = "tag_FaturamentoBloqueado"
        Me.Label56.Text = "Bloquear Vendas a Prazo"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(84, 6)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(76, 13)
        Me.Label55.TabIndex = 160
        Me.Label55.Tag = "tag_Contato"
        Me.Label55.Text = "Nome Contato"
        '
        'txt_Contato
        '
        Me.txt_Contato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Contato.Location = New System.Drawing.Point(181, 3)
        Me.txt_Contato.MaxLength = 50
        Me.txt_Contato.Name = "txt_Contato"
        Me.txt_Contato.Size = New System.Drawing.Size(335, 21)
        Me.txt_Contato.TabIndex = 56
        Me.txt_Contato.Tag = "tag_Contato"
        '
        'txt_NrMelhor_Dia
        '
        Me.txt_NrMelhor_Dia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrMelhor_Dia.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrMelhor_Dia.MaxLength = 2
        Me.txt_NrMelhor_Dia.Name = "txt_NrMelhor_Dia"
        Me.txt_NrMelhor_Dia.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrMelhor_Dia.TabIndex = 49
        Me.txt_NrMelhor_Dia.Tag = "tag_NrMelhor_Dia"
        Me.txt_NrMelhor_Dia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(36, 6)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(129, 13)
        Me.Label54.TabIndex = 158
        Me.Label54.Tag = "tag_NrMelhor_Dia"
        Me.Label54.Text = "Melhor dia de Vencimento"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(90, 3)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(70, 13)
        Me.Label37.TabIndex = 156
        Me.Label37.Tag = "tag_OBS"
        Me.Label37.Text = "Observações"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(181, 3)
        Me.txt_OBS.MaxLength = 500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS.Size = New System.Drawing.Size(621, 66)
        Me.txt_OBS.TabIndex = 58
        Me.txt_OBS.Tag = "tag_OBS"
        '
        'gb_EnderecoCobranca
        '
        Me.gb_EnderecoCobranca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_EnderecoCobranca.Controls.Add(Me.lkb_EnderecoCobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.lbl_Cidade_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.btn_Cidade_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label43)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Cidade_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_CEP_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label45)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Endereco_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label47)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Numero_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label49)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Letra_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label50)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_CxPostal_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label51)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Complemento_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label52)
        Me.gb_EnderecoCobranca.Controls.Add(Me.txt_Bairro_Cobranca)
        Me.gb_EnderecoCobranca.Controls.Add(Me.Label53)
        Me.gb_EnderecoCobranca.Location = New System.Drawing.Point(5, 6)
        Me.gb_EnderecoCobranca.Name = "gb_EnderecoCobranca"
        Me.gb_EnderecoCobranca.Size = New System.Drawing.Size(1207, 221)
        Me.gb_EnderecoCobranca.TabIndex = 63
        Me.gb_EnderecoCobranca.TabStop = False
        Me.gb_EnderecoCobranca.Tag = "tag_Endereco_Cobranca"
        Me.gb_EnderecoCobranca.Text = " Endereço para Cobrança "
        '
        'lkb_EnderecoCobranca
        '
        Me.lkb_EnderecoCobranca.AutoSize = True
        Me.lkb_EnderecoCobranca.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lkb_EnderecoCobranca.Location = New System.Drawing.Point(241, 26)
        Me.lkb_EnderecoCobranca.Name = "lkb_EnderecoCobranca"
        Me.lkb_EnderecoCobranca.Size = New System.Drawing.Size(257, 13)
        Me.lkb_EnderecoCobranca.TabIndex = 1
        Me.lkb_EnderecoCobranca.TabStop = True
        Me.lkb_EnderecoCobranca.Text = "Endereço de Cobrança Igual ao Endereço do Cliente"
        '
        'lbl_Cidade_Cobranca
        '
        Me.lbl_Cidade_Cobranca.AutoSize = True
        Me.lbl_Cidade_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cidade_Cobranca.Location = New System.Drawing.Point(263, 50)
        Me.lbl_Cidade_Cobranca.Name = "lbl_Cidade_Cobranca"
        Me.lbl_Cidade_Cobranca.Size = New System.Drawing.Size(49, 13)
        Me.lbl_Cidade_Cobranca.TabIndex = 117
        Me.lbl_Cidade_Cobranca.Text = "CIDADE"
        '
        'btn_Cidade_Cobranca
        '
        Me.btn_Cidade_Cobranca.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cidade_Cobranca.Location = New System.Drawing.Point(236, 45)
        Me.btn_Cidade_Cobranca.Name = "btn_Cidade_Cobranca"
        Me.btn_Cidade_Cobranca.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cidade_Cobranca.TabIndex = 3
        Me.btn_Cidade_Cobranca.TabStop = False
        Me.btn_Cidade_Cobranca.Tag = "tag_Cidade_Cobranca"
        Me.btn_Cidade_Cobranca.Text = "..."
        Me.btn_Cidade_Cobranca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cidade_Cobranca.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(71, 50)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(89, 13)
        Me.Label43.TabIndex = 116
        Me.Label43.Tag = "tag_Cidade_Cobranca"
        Me.Label43.Text = "Cidade Cobrança"
        '
        'txt_Cidade_Cobranca
        '
        Me.txt_Cidade_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade_Cobranca.Location = New System.Drawing.Point(176, 46)
        Me.txt_Cidade_Cobranca.Name = "txt_Cidade_Cobranca"
        Me.txt_Cidade_Cobranca.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cidade_Cobranca.TabIndex = 2
        Me.txt_Cidade_Cobranca.Tag = "tag_Cidade_Cobranca"
        Me.txt_Cidade_Cobranca.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_CEP_Cobranca
        '
        Me.txt_CEP_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CEP_Cobranca.Location = New System.Drawing.Point(176, 22)
        Me.txt_CEP_Cobranca.MaxLength = 8
        Me.txt_CEP_Cobranca.Name = "txt_CEP_Cobranca"
        Me.txt_CEP_Cobranca.Size = New System.Drawing.Size(60, 21)
        Me.txt_CEP_Cobranca.TabIndex = 0
        Me.txt_CEP_Cobranca.Tag = "tag_CEP_Cobranca"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(85, 26)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(75, 13)
        Me.Label45.TabIndex = 109
        Me.Label45.Tag = "tag_CEP_Cobranca"
        Me.Label45.Text = "CEP Cobrança"
        '
        'txt_Endereco_Cobranca
        '
        Me.txt_Endereco_Cobranca.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco_Cobranca.Location = New System.Drawing.Point(176, 70)
        Me.txt_Endereco_Cobranca.MaxLength = 60
        Me.txt_Endereco_Cobranca.Name = "txt_Endereco_Cobranca"
        Me.txt_Endereco_Cobranca.Size = New System.Drawing.Size(532, 21)
        Me.txt_Endereco_Cobranca.TabIndex = 4
        Me.txt_Endereco_Cobranca.Tag = "tag_Endereco_Cobranca"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub

End Class
