Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'txt_CEP
        '
        Me.txt_CEP.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(124, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Bairro"
        '
        'txt_Bairro
        '
        Me.txt_Bairro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro.Location = New System.Drawing.Point(181, 3)
        Me.txt_Bairro.MaxLength = 40
        Me.txt_Bairro.Name = "txt_Bairro"
        Me.txt_Bairro.Size = New System.Drawing.Size(335, 21)
        Me.txt_Bairro.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(93, 6)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 13)
        Me.Label13.TabIndex = 46
        Me.Label13.Tag = "tag_Complemento"
        Me.Label13.Text = "Complemento"
        '
        'txt_Complemento
        '
        Me.txt_Complemento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complemento.Location = New System.Drawing.Point(181, 3)
        Me.txt_Complemento.MaxLength = 50
        Me.txt_Complemento.Name = "txt_Complemento"
        Me.txt_Complemento.Size = New System.Drawing.Size(158, 21)
        Me.txt_Complemento.TabIndex = 7
        Me.txt_Complemento.Tag = "tag_Complemento"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(99, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 13)
        Me.Label14.TabIndex = 44
        Me.Label14.Tag = "tag_Caixa_Postal"
        Me.Label14.Text = "Caixa Postal"
        '
        'txt_CxPostal
        '
        Me.txt_CxPostal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CxPostal.Location = New System.Drawing.Point(181, 3)
        Me.txt_CxPostal.MaxLength = 10
        Me.txt_CxPostal.Name = "txt_CxPostal"
        Me.txt_CxPostal.Size = New System.Drawing.Size(60, 21)
        Me.txt_CxPostal.TabIndex = 6
        Me.txt_CxPostal.Tag = "tag_Caixa_Postal"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(133, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(32, 13)
        Me.Label15.TabIndex = 42
        Me.Label15.Tag = "tag_Letra"
        Me.Label15.Text = "Letra"
        '
        'txt_Letra
        '
        Me.txt_Letra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Letra.Location = New System.Drawing.Point(181, 3)
        Me.txt_Letra.MaxLength = 3
        Me.txt_Letra.Name = "txt_Letra"
        Me.txt_Letra.Size = New System.Drawing.Size(60, 21)
        Me.txt_Letra.TabIndex = 5
        Me.txt_Letra.Tag = "tag_Letra"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(114, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(51, 13)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "Número"
        '
        'txt_Numero
        '
        Me.txt_Numero.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Numero.Location = New System.Drawing.Point(181, 3)
        Me.txt_Numero.MaxLength = 9
        Me.txt_Numero.Name = "txt_Numero"
        Me.txt_Numero.Size = New System.Drawing.Size(60, 21)
        Me.txt_Numero.TabIndex = 4
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(106, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(59, 13)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Endereço"
        '
        'txt_Endereco
        '
        Me.txt_Endereco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco.Location = New System.Drawing.Point(181, 3)
        Me.txt_Endereco.MaxLength = 120
        Me.txt_Endereco.Name = "txt_Endereco"
        Me.txt_Endereco.Size = New System.Drawing.Size(532, 21)
        Me.txt_Endereco.TabIndex = 3
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(134, 6)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(31, 13)
        Me.Label22.TabIndex = 64
        Me.Label22.Tag = "tag_Email"
        Me.Label22.Text = "Email"
        '
        'txt_Email
        '
        Me.txt_Email.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Email.Location = New System.Drawing.Point(181, 3)
        Me.txt_Email.MaxLength = 1000
        Me.txt_Email.Name = "txt_Email"
        Me.txt_Email.Size = New System.Drawing.Size(335, 21)
        Me.txt_Email.TabIndex = 35
        Me.txt_Email.Tag = "tag_Email"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(140, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(25, 13)
        Me.Label23.TabIndex = 62
        Me.Label23.Tag = "tag_Site"
        Me.Label23.Text = "Site"
        '
        'txt_Site
        '
        Me.txt_Site.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Site.Location = New System.Drawing.Point(181, 3)
        Me.txt_Site.MaxLength = 50
        Me.txt_Site.Name = "txt_Site"
        Me.txt_Site.Size = New System.Drawing.Size(335, 21)
        Me.txt_Site.TabIndex = 34
        Me.txt_Site.Tag = "tag_Site"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(125, 6)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(40, 13)
        Me.Label24.TabIndex = 60
        Me.Label24.Tag = "tag_Celular"
        Me.Label24.Text = "Celular"
        '
        'txt_Celular
        '
        Me.txt_Celular.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Celular.Location = New System.Drawing.Point(181, 3)
        Me.txt_Celular.MaxLength = 9
        Me.txt_Celular.Name = "txt_Celular"
        Me.txt_Celular.Size = New System.Drawing.Size(85, 21)
        Me.txt_Celular.TabIndex = 33
        Me.txt_Celular.Tag = "tag_Celular"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(140, 6)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(25, 13)
        Me.Label25.TabIndex = 58
        Me.Label25.Tag = "tag_Fax"
        Me.Label25.Text = "Fax"
        '
        'txt_Fax
        '
        Me.txt_Fax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Fax.Location = New System.Drawing.Point(181, 3)
        Me.txt_Fax.MaxLength = 8
        Me.txt_Fax.Name = "txt_Fax"
        Me.txt_Fax.Size = New System.Drawing.Size(85, 21)
        Me.txt_Fax.TabIndex = 31
        Me.txt_Fax.Tag = "tag_Fax"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(116, 7)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(49, 13)
        Me.Label26.TabIndex = 56
        Me.Label26.Tag = "tag_Telefone"
        Me.Label26.Text = "Telefone"
        '
        'txt_Telefone
        '
        Me.txt_Telefone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone.Location = New System.Drawing.Point(181, 3)
        Me.txt_Telefone.MaxLength = 11
        Me.txt_Telefone.Name = "txt_Telefone"
        Me.txt_Telefone.Size = New System.Drawing.Size(85, 21)
        Me.txt_Telefone.TabIndex = 29
        Me.txt_Telefone.Tag = "tag_Telefone"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(137, 7)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(28, 13)
        Me.Label27.TabIndex = 54
        Me.Label27.Tag = "tag_DDD"
        Me.Label27.Text = "DDD"
        '
        'txt_DDD
        '
        Me.txt_DDD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DDD.Location = New System.Drawing.Point(181, 3)
        Me.txt_DDD.MaxLength = 2
        Me.txt_DDD.Name = "txt_DDD"
        Me.txt_DDD.Size = New System.Drawing.Size(42, 21)
        Me.txt_DDD.TabIndex = 28
        Me.txt_DDD.Tag = "tag_DDD"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(69, 7)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(96, 13)
        Me.Label29.TabIndex = 50
        Me.Label29.Tag = "tag_InscMunicipal"
        Me.Label29.Text = "Inscrição Municipal"
        '
        'txt_InscMunicipal
        '
        Me.txt_InscMunicipal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InscMunicipal.Location = New System.Drawing.Point(181, 3)
        Me.txt_InscMunicipal.MaxLength = 20
        Me.txt_InscMunicipal.Name = "txt_InscMunicipal"
        Me.txt_InscMunicipal.Size = New System.Drawing.Size(85, 21)
        Me.txt_InscMunicipal.TabIndex = 23
        Me.txt_InscMunicipal.Tag = "tag_InscMunicipal"
        '
        'lbl_Origem
        '
        Me.lbl_Origem.AutoSize = True
        Me.lbl_Origem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Origem.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Origem.Name = "lbl_Origem"
        Me.lbl_Origem.Size = New System.Drawing.Size(52, 13)
        Me.lbl_Origem.TabIndex = 95
        Me.lbl_Origem.Text = "ORIGEM"
        '
        'btn_Origem
        '
        Me.btn_Origem.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Origem.Location = New System.Drawing.Point(241, 2)
        Me.btn_Origem.Name = "btn_Origem"
        Me.btn_Origem.Size = New System.Drawing.Size(25, 23)
        Me.btn_Origem.TabIndex = 44
        Me.btn_Origem.TabStop = False
        Me.btn_Origem.Tag = "tag_Origem"
        Me.btn_Origem.Text = "..."
        Me.btn_Origem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Origem.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(124, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(41, 13)
        Me.Label20.TabIndex = 94
        Me.Label20.Tag = "tag_Origem"
        Me.Label20.Text = "Origem"
        '
        'txt_Origem
        '
        Me.txt_Origem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Origem.Location = New System.Drawing.Point(181, 3)
        Me.txt_Origem.Name = "txt_Origem"
        Me.txt_Origem.Size = New System.Drawing.Size(60, 21)
        Me.txt_Origem.TabIndex = 43
        Me.txt_Origem.Tag = "tag_Origem"
        Me.txt_Origem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Regiao
        '
        Me.lbl_Regiao.AutoSize = True
        Me.lbl_Regiao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Regiao.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Regiao.Name = "lbl_Regiao"
        Me.lbl_Regiao.Size = New System.Drawing.Size(50, 13)
        Me.lbl_Regiao.TabIndex = 93
        Me.lbl_Regiao.Text = "REGIÃO"
        '
        'btn_Regiao
        '
        Me.btn_Regiao.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Regiao.Location = New System.Drawing.Point(241, 2)
        Me.btn_Regiao.Name = "btn_Regiao"
        Me.btn_Regiao.Size = New System.Drawing.Size(25, 23)
        Me.btn_Regiao.TabIndex = 42
        Me.btn_Regiao.TabStop = False
        Me.btn_Regiao.Tag = "tag_Regiao"
        Me.btn_Regiao.Text = "..."
        Me.btn_Regiao.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Regiao.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(125, 7)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(40, 13)
        Me.Label21.TabIndex = 92
        Me.Label21.Tag = "tag_Regiao"
        Me.Label21.Text = "Região"
        '
        'txt_Regiao
        '
        Me.txt_Regiao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Regiao.Location = New System.Drawing.Point(181, 3)
        Me.txt_Regiao.Name = "txt_Regiao"
        Me.txt_Regiao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Regiao.TabIndex = 41
        Me.txt_Regiao.Tag = "tag_Regiao"
        Me.txt_Regiao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Cidade
        '
        Me.lbl_Cidade.AutoSize = True
        Me.lbl_Cidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cidade.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Cidade.Name = "lbl_Cidade"
        Me.lbl_Cidade.Size = New System.Drawing.Size(49, 13)
        Me.lbl_Cidade.TabIndex = 9
        Me.lbl_Cidade.Text = "CIDADE"
        '
        'btn_Cidade
        '
        Me.btn_Cidade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cidade.Location = New System.Drawing.Point(241, 2)
        Me.btn_Cidade.Name = "btn_Cidade"
        Me.btn_Cidade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cidade.TabIndex = 2
        Me.btn_Cidade.TabStop = False
        Me.btn_Cidade.Text = "..."
        Me.btn_Cidade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cidade.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(120, 7)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(45, 13)
        Me.Label35.TabIndex = 98
        Me.Label35.Text = "Cidade"
        '
        'txt_Cidade
        '
        Me.txt_Cidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade.Location = New System.Drawing.Point(181, 3)
        Me.txt_Cidade.Name = "txt_Cidade"
        Me.txt_Cidade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cidade.TabIndex = 1
        Me.txt_Cidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Atividade
        '
        Me.lbl_Atividade.AutoSize = True
        Me.lbl_Atividade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Atividade.Location = New System.Drawing.Point(268, 7)
        Me.lbl_Atividade.Name = "lbl_Atividade"
        Me.lbl_Atividade.Size = New System.Drawing.Size(138, 13)
        Me.lbl_Atividade.TabIndex = 103
        Me.lbl_Atividade.Text = "ATIVIDADE ECONOMICA"
        '
        'btn_Atividade
        '
        Me.btn_Atividade.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Atividade.Location = New System.Drawing.Point(241, 2)
        Me.btn_Atividade.Name = "btn_Atividade"
        Me.btn_Atividade.Size = New System.Drawing.Size(25, 23)
        Me.btn_Atividade.TabIndex = 46
        Me.btn_Atividade.TabStop = False
        Me.btn_Atividade.Tag = "tag_Atividade"
        Me.btn_Atividade.Text = "..."
        Me.btn_Atividade.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Atividade.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(60, 7)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(105, 13)
        Me.Label36.TabIndex = 102
        Me.Label36.Tag = "tag_Atividade"
        Me.Label36.Text = "Atividade Economica"
        '
        'txt_Atividade
        '
        Me.txt_Atividade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Atividade.Location = New System.Drawing.Point(181, 3)
        Me.txt_Atividade.Name = "txt_Atividade"
        Me.txt_Atividade.Size = New System.Drawing.Size(60, 21)
        Me.txt_Atividade.TabIndex = 45
        Me.txt_Atividade.Tag = "tag_Atividade"
        Me.txt_Atividade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gb_PessoaFisica
        '
        Me.gb_PessoaFisica.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_DtAniversario)
        Me.gb_PessoaFisica.Controls.Add(Me.Label115)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_RG_DtEmissao)
        Me.gb_PessoaFisica.Controls.Add(Me.Label)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Bairro_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label222)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Complemento_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label117)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_CEP_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label114)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_DtAdmissao)
        Me.gb_PessoaFisica.Controls.Add(Me.Label113)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Estado_Civil)
        Me.gb_PessoaFisica.Controls.Add(Me.Label92)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_RG_UF)
        Me.gb_PessoaFisica.Controls.Add(Me.Label112)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_RG_Orgao_Expedidor)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Tipo_Residencia)
        Me.gb_PessoaFisica.Controls.Add(Me.Label111)
        Me.gb_PessoaFisica.Controls.Add(Me.cmb_Enviar_SPC)
        Me.gb_PessoaFisica.Controls.Add(Me.Label110)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Pessoa_Contato)
        Me.gb_PessoaFisica.Controls.Add(Me.Label108)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Telefone_Residencia)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_NrDDD_Residencia)
        Me.gb_PessoaFisica.Controls.Add(Me.Label109)
        Me.gb_PessoaFisica.Controls.Add(Me.Label106)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_VlFinanciamento)
        Me.gb_PessoaFisica.Controls.Add(Me.Label107)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_VlAluguel)
        Me.gb_PessoaFisica.Controls.Add(Me.Label105)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Emprego_Anterior)
        Me.gb_PessoaFisica.Controls.Add(Me.Label104)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Tempo_Residencia)
        Me.gb_PessoaFisica.Controls.Add(Me.Label103)
        Me.gb_PessoaFisica.Controls.Add(Me.Label102)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_VlOutras_Rendas)
        Me.gb_PessoaFisica.Controls.Add(Me.Label85)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_VlRenda_Familiar)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_VlSalario)
        Me.gb_PessoaFisica.Controls.Add(Me.Label86)
        Me.gb_PessoaFisica.Controls.Add(Me.Label83)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Telefone_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_DDD_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label84)
        Me.gb_PessoaFisica.Controls.Add(Me.lbl_Cidade_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.btn_Cidade_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label81)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Cidade_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Endereco_Trabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label82)
        Me.gb_PessoaFisica.Controls.Add(Me.Label28)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_RG)
        Me.gb_PessoaFisica.Controls.Add(Me.Label38)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Profissao)
        Me.gb_PessoaFisica.Controls.Add(Me.Label39)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Naturalidade)
        Me.gb_PessoaFisica.Controls.Add(Me.Label30)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Escolaridade)
        Me.gb_PessoaFisica.Controls.Add(Me.Label31)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_EmpresaTrabalho)
        Me.gb_PessoaFisica.Controls.Add(Me.Label33)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Mae)
        Me.gb_PessoaFisica.Controls.Add(Me.Label34)
        Me.gb_PessoaFisica.Controls.Add(Me.txt_Pai)
        Me.gb_PessoaFisica.Controls.Add(Me.Label18)
        Me.gb_PessoaFisica.Location = New System.Drawing.Point(8, 6)
        Me.gb_PessoaFisica.Name = "gb_PessoaFisica"
        Me.gb_PessoaFisica.Size = New System.Drawing.Size(1204, 749)
        Me.gb_PessoaFisica.TabIndex = 66
        Me.gb_PessoaFisica.TabStop = False
        Me.gb_PessoaFisica.Tag = "tag_Pessoa_Fisica"
        Me.gb_PessoaFisica.Text = " Pessoa Física "
        '
        'txt_DtAniversario
        '
        Me.txt_DtAniversario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtAniversario.Location = New System.Drawing.Point(173, 16)
        Me.txt_DtAniversario.MaxLength = 10
        Me.txt_DtAniversario.Name = "txt_DtAniversario"
        Me.txt_DtAniversario.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtAniversario.TabIndex = 0
        Me.txt_DtAniversario.Tag = "tag_DtNascimento"
        Me.txt_DtAniversario.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label115.Location = New System.Drawing.Point(76, 67)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(80, 13)
        Me.Label115.TabIndex = 258
        Me.Label115.Tag = "tag_DtEmissao_RG"
        Me.Label115.Text = "Dt. Emissão RG"
        '
        'txt_RG_DtEmissao
        '
        Me.txt_RG_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RG_DtEmissao.Location = New System.Drawing.Point(172, 63)
        Me.txt_RG_DtEmissao.MaxLength = 10
        Me.txt_RG_DtEmissao.Name = "txt_RG_DtEmissao"
        Me.txt_RG_DtEmissao.Size = New System.Drawing.Size(85, 21)
        Me.txt_RG_DtEmissao.TabIndex = 4
        Me.txt_RG_DtEmissao.Tag = "tag_DtEmissao_RG"
        Me.txt_RG_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label.Location = New System.Drawing.Point(76, 357)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(80, 13)
        Me.Label.TabIndex = 256
        Me.Label.Tag = "tag_Bairro_Trabalho"
        Me.Label.Text = "Bairro Trabalho"
        '
        'txt_Bairro_Trabalho
        '
        Me.txt_Bairro_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro_Trabalho.Location = New System.Drawing.Point(172, 353)
        Me.txt_Bairro_Trabalho.MaxLength = 40
        Me.txt_Bairro_Trabalho.Name = "txt_Bairro_Trabalho"
        Me.txt_Bairro_Trabalho.Size = New System.Drawing.Size(335, 21)
        Me.txt_Bairro_Trabalho.TabIndex = 17
        Me.txt_Bairro_Trabalho.Tag = "tag_Bairro_Trabalho"
        '
        'Label222
        '
        Me.Label222.AutoSize = True
        Me.Label222.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label222.Location = New System.Drawing.Point(39, 333)
        Me.Label222.Name = "Label222"
        Me.Label222.Size = New System.Drawing.Size(117, 13)
        Me.Label222.TabIndex = 255
        Me.Label222.Tag = "tag_Complemento_Trabalho"
        Me.Label222.Text = "Complemento Trabalho"
        '
        'txt_Complemento_Trabalho
        '
        Me.txt_Complemento_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Complemento_Trabalho.Location = New System.Drawing.Point(172, 329)
        Me.txt_Complemento_Trabalho.MaxLength = 50
        Me.txt_Complemento_Trabalho.Name = "txt_Complemento_Trabalho"
        Me.txt_Complemento_Trabalho.Size = New System.Drawing.Size(158, 21)
        Me.txt_Complemento_Trabalho.TabIndex = 16
        Me.txt_Complemento_Trabalho.Tag = "tag_Complemento_Trabalho"
        '
        'Label117
        '
        Me.Label117.AutoSize = True
        Me.Label117.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label117.Location = New System.Drawing.Point(87, 381)
        Me.Label117.Name = "Label117"
        Me.Label117.Size = New System.Drawing.Size(69, 13)
        Me.Label117.TabIndex = 254
        Me.Label117.Tag = "tag_CEP_Trabalho"
        Me.Label117.Text = "CEP Trabaho"
        '
        'txt_CEP_Trabalho
        '
        Me.txt_CEP_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CEP_Trabalho.Location = New System.Drawing.Point(172, 377)
        Me.txt_CEP_Trabalho.MaxLength = 8
        Me.txt_CEP_Trabalho.Name = "txt_CEP_Trabalho"
        Me.txt_CEP_Trabalho.Size = New System.Drawing.Size(60, 21)
        Me.txt_CEP_Trabalho.TabIndex = 18
        Me.txt_CEP_Trabalho.Tag = "tag_CEP_Trabalho"
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label114.Location = New System.Drawing.Point(86, 163)
        Me.Label114.Name = "Label114"
        Me.Label114.Size = New System.Drawing.Size(70, 13)
        Me.Label114.TabIndex = 250
        Me.Label114.Tag = "tag_DtAdmissao"
        Me.Label114.Text = "Dt. Admissão"
        '
        'txt_DtAdmissao
        '
        Me.txt_DtAdmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtAdmissao.Location = New System.Drawing.Point(172, 159)
        Me.txt_DtAdmissao.MaxLength = 10
        Me.txt_DtAdmissao.Name = "txt_DtAdmissao"
        Me.txt_DtAdmissao.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtAdmissao.TabIndex = 8
        Me.txt_DtAdmissao.Tag = "tag_DtAdmissao"
        Me.txt_DtAdmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label113
        '
        Me.Label113.AutoSize = True
        Me.Label113.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label113.Location = New System.Drawing.Point(94, 260)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(62, 13)
        Me.Label113.TabIndex = 248
        Me.Label113.Tag = "tag_Estado_Civil"
        Me.Label113.Text = "Estado Civil"
        '
        'txt_Estado_Civil
        '
        Me.txt_Estado_Civil.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Estado_Civil.Location = New System.Drawing.Point(172, 256)
        Me.txt_Estado_Civil.MaxLength = 50
        Me.txt_Estado_Civil.Name = "txt_Estado_Civil"
        Me.txt_Estado_Civil.Size = New System.Drawing.Size(335, 21)
        Me.txt_Estado_Civil.TabIndex = 12
        Me.txt_Estado_Civil.Tag = "tag_Estado_Civil"
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label92.Location = New System.Drawing.Point(446, 43)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(20, 13)
        Me.Label92.TabIndex = 246
        Me.Label92.Tag = "tag_UF"
        Me.Label92.Text = "UF"
        '
        'txt_RG_UF
        '
        Me.txt_RG_UF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RG_UF.Location = New System.Drawing.Point(472, 39)
        Me.txt_RG_UF.MaxLength = 2
        Me.txt_RG_UF.Name = "txt_RG_UF"
        Me.txt_RG_UF.Size = New System.Drawing.Size(35, 21)
        Me.txt_RG_UF.TabIndex = 3
        Me.txt_RG_UF.Tag = "tag_UF"
        Me.txt_RG_UF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label112
        '
        Me.Label112.AutoSize = True
        Me.Label112.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label112.Location = New System.Drawing.Point(262, 43)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(88, 13)
        Me.Label112.TabIndex = 245
        Me.Label112.Tag = "tag_RG_Orgao_Expedidor"
        Me.Label112.Text = "Órgão Expedidor"
        '
        'txt_RG_Orgao_Expedidor
        '
        Me.txt_RG_Orgao_Expedidor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RG_Orgao_Expedidor.Location = New System.Drawing.Point(356, 39)
        Me.txt_RG_Orgao_Expedidor.MaxLength = 10
        Me.txt_RG_Orgao_Expedidor.Name = "txt_RG_Orgao_Expedidor"
        Me.txt_RG_Orgao_Expedidor.Size = New System.Drawing.Size(85, 21)
        Me.txt_RG_Orgao_Expedidor.TabIndex = 2
        Me.txt_RG_Orgao_Expedidor.Tag = "tag_RG_Orgao_Expedidor"
        '
        'txt_Tipo_Residencia
        '
        Me.txt_Tipo_Residencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Residencia.Location = New System.Drawing.Point(172, 689)
        Me.txt_Tipo_Residencia.MaxLength = 40
        Me.txt_Tipo_Residencia.Name = "txt_Tipo_Residencia"
        Me.txt_Tipo_Residencia.Size = New System.Drawing.Size(335, 21)
        Me.txt_Tipo_Residencia.TabIndex = 31
        Me.txt_Tipo_Residencia.Tag = "tag_Tempo_Residencia"
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(72, 717)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(84, 13)
        Me.Label111.TabIndex = 241
        Me.Label111.Tag = "tag_Enviar_SPC"
        Me.Label111.Text = "Enviar para SPC"
        '
        'cmb_Enviar_SPC
        '
        Me.cmb_Enviar_SPC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Enviar_SPC.FormattingEnabled = True
        Me.cmb_Enviar_SPC.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Enviar_SPC.Location = New System.Drawing.Point(172, 713)
        Me.cmb_Enviar_SPC.Name = "cmb_Enviar_SPC"
        Me.cmb_Enviar_SPC.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Enviar_SPC.TabIndex = 32
        Me.cmb_Enviar_SPC.Tag = "tag_Enviar_SPC"
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label110.Location = New System.Drawing.Point(48, 501)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(108, 13)
        Me.Label110.TabIndex = 239
        Me.Label110.Tag = "tag_Pessoa_Contato"
        Me.Label110.Text = "Pessoa para Contato"
        '
        'txt_Pessoa_Contato
        '
        Me.txt_Pessoa_Contato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Pessoa_Contato.Location = New System.Drawing.Point(172, 497)
        Me.txt_Pessoa_Contato.MaxLength = 50
        Me.txt_Pessoa_Contato.Name = "txt_Pessoa_Contato"
        Me.txt_Pessoa_Contato.Size = New System.Drawing.Size(335, 21)
        Me.txt_Pessoa_Contato.TabIndex = 23
        Me.txt_Pessoa_Contato.Tag = "tag_Pessoa_Contato"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label108.Location = New System.Drawing.Point(51, 477)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(105, 13)
        Me.Label108.TabIndex = 237
        Me.Label108.Tag = "tag_Telefone_Residencial"
        Me.Label108.Text = "Telefone Residêncial"
        '
        'txt_Telefone_Residencia
        '
        Me.txt_Telefone_Residencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone_Residencia.Location = New System.Drawing.Point(172, 473)
        Me.txt_Telefone_Residencia.MaxLength = 11
        Me.txt_Telefone_Residencia.Name = "txt_Telefone_Residencia"
        Me.txt_Telefone_Residencia.Size = New System.Drawing.Size(83, 21)
        Me.txt_Telefone_Residencia.TabIndex = 22
        Me.txt_Telefone_Residencia.Tag = "tag_Telefone_Residencial"
        '
        'txt_NrDDD_Residencia
        '
        Me.txt_NrDDD_Residencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDDD_Residencia.Location = New System.Drawing.Point(172, 449)
        Me.txt_NrDDD_Residencia.MaxLength = 2
        Me.txt_NrDDD_Residencia.Name = "txt_NrDDD_Residencia"
        Me.txt_NrDDD_Residencia.Size = New System.Drawing.Size(42, 21)
        Me.txt_NrDDD_Residencia.TabIndex = 21
        Me.txt_NrDDD_Residencia.Tag = "tag_DDD_Residencia"
        '
        'Label109
        '
        Me.Label109.AutoSize = True
        Me.Label109.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label109.Location = New System.Drawing.Point(72, 453)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(84, 13)
        Me.Label109.TabIndex = 236
        Me.Label109.Tag = "tag_DDD_Residencia"
        Me.Label109.Text = "DDD Residêncial"
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label106.Location = New System.Drawing.Point(53, 621)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(103, 13)
        Me.Label106.TabIndex = 233
        Me.Label106.Tag = "tag_VlFinanciamento"
        Me.Label106.Text = "Valor Financiamento"
        '
        'txt_VlFinanciamento
        '
        Me.txt_VlFinanciamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFinanciamento.Location = New System.Drawing.Point(172, 617)
        Me.txt_VlFinanciamento.MaxLength = 9
        Me.txt_VlFinanciamento.Name = "txt_VlFinanciamento"
        Me.txt_VlFinanciamento.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlFinanciamento.TabIndex = 28
        Me.txt_VlFinanciamento.Tag = "tag_VlFinanciamento"
        Me.txt_VlFinanciamento.Text = "0,00"
        Me.txt_VlFinanciamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label107.Location = New System.Drawing.Point(87, 597)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(69, 13)
        Me.Label107.TabIndex = 231
        Me.Label107.Tag = "tag_VlAluguel"
        Me.Label107.Text = "Valor Aluguel"
        '
        'txt_VlAluguel
        '
        Me.txt_VlAluguel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlAluguel.Location = New System.Drawing.Point(172, 593)
        Me.txt_VlAluguel.MaxLength = 9
        Me.txt_VlAluguel.Name = "txt_VlAluguel"
        Me.txt_VlAluguel.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlAluguel.TabIndex = 27
        Me.txt_VlAluguel.Tag = "tag_VlAluguel"
        Me.txt_VlAluguel.Text = "0,00"
        Me.txt_VlAluguel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label105
        '
        Me.Label105.AutoSize = True
        Me.Label105.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label105.Location = New System.Drawing.Point(60, 693)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(96, 13)
        Me.Label105.TabIndex = 228
        Me.Label105.Text = "Tipo de Residência"
        '
        'txt_Emprego_Anterior
        '
        Me.txt_Emprego_Anterior.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Emprego_Anterior.Location = New System.Drawing.Point(172, 641)
        Me.txt_Emprego_Anterior.MaxLength = 40
        Me.txt_Emprego_Anterior.Name = "txt_Emprego_Anterior"
        Me.txt_Emprego_Anterior.Size = New System.Drawing.Size(335, 21)
        Me.txt_Emprego_Anterior.TabIndex = 29
        Me.txt_Emprego_Anterior.Tag = "tag_Emprego_Anterior"
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label104.Location = New System.Drawing.Point(65, 645)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(91, 13)
        Me.Label104.TabIndex = 226
        Me.Label104.Tag = "tag_Emprego_Anterior"
        Me.Label104.Text = "Emprego Anterior"
        '
        'txt_Tempo_Residencia
        '
        Me.txt_Tempo_Residencia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tempo_Residencia.Location = New System.Drawing.Point(172, 665)
        Me.txt_Tempo_Residencia.MaxLength = 40
        Me.txt_Tempo_Residencia.Name = "txt_Tempo_Residencia"
        Me.txt_Tempo_Residencia.Size = New System.Drawing.Size(335, 21)
        Me.txt_Tempo_Residencia.TabIndex = 30
        Me.txt_Tempo_Residencia.Tag = "tag_Tempo_Residencia"
        '
        'Label103
        '
        Me.Label103.AutoSize = True
        Me.Label103.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label103.Location = New System.Drawing.Point(48, 669)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(108, 13)
        Me.Label103.TabIndex = 224
        Me.Label103.Tag = "tag_Tempo_Residencia"
        Me.Label103.Text = "Tempo de Residência"
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label102.Location = New System.Drawing.Point(77, 573)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(79, 13)
        Me.Label102.TabIndex = 222
        Me.Label102.Tag = "tag_VlOutras_Rendas"
        Me.Label102.Text = "Outras Rendas"
        '
        'txt_VlOutras_Rendas
        '
        Me.txt_VlOutras_Rendas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlOutras_Rendas.Location = New System.Drawing.Point(172, 569)
        Me.txt_VlOutras_Rendas.MaxLength = 9
        Me.txt_VlOutras_Rendas.Name = "txt_VlOutras_Rendas"
        Me.txt_VlOutras_Rendas.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlOutras_Rendas.TabIndex = 26
        Me.txt_VlOutras_Rendas.Tag = "tag_VlOutras_Rendas"
        Me.txt_VlOutras_Rendas.Text = "0,00"
        Me.txt_VlOutras_Rendas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label85.Location = New System.Drawing.Point(79, 549)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(77, 13)
        Me.Label85.TabIndex = 190
        Me.Label85.Tag = "tag_VlRenda_Familiar"
        Me.Label85.Text = "Renda Familiar"
        '
        'txt_VlRenda_Familiar
        '
        Me.txt_VlRenda_Familiar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlRenda_Familiar.Location = New System.Drawing.Point(172, 545)
        Me.txt_VlRenda_Familiar.MaxLength = 9
        Me.txt_VlRenda_Familiar.Name = "txt_VlRenda_Familiar"
        Me.txt_VlRenda_Familiar.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlRenda_Familiar.TabIndex = 25
        Me.txt_VlRenda_Familiar.Tag = "tag_VlRenda_Familiar"
        Me.txt_VlRenda_Familiar.Text = "0,00"
        Me.txt_VlRenda_Familiar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_VlSalario
        '
        Me.txt_VlSalario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlSalario.Location = New System.Drawing.Point(172, 521)
        Me.txt_VlSalario.MaxLength = 9
        Me.txt_VlSalario.Name = "txt_VlSalario"
        Me.txt_VlSalario.Size = New System.Drawing.Size(83, 21)
        Me.txt_VlSalario.TabIndex = 24
        Me.txt_VlSalario.Tag = "tag_VlSalario"
        Me.txt_VlSalario.Text = "0,00"
        Me.txt_VlSalario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label86.Location = New System.Drawing.Point(117, 525)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(39, 13)
        Me.Label86.TabIndex = 189
        Me.Label86.Tag = "tag_VlSalario"
        Me.Label86.Text = "Salário"
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label83.Location = New System.Drawing.Point(62, 429)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(94, 13)
        Me.Label83.TabIndex = 127
        Me.Label83.Tag = "tag_Telefone_Trabalho"
        Me.Label83.Text = "Telefone Trabalho"
        '
        'txt_Telefone_Trabalho
        '
        Me.txt_Telefone_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone_Trabalho.Location = New System.Drawing.Point(172, 425)
        Me.txt_Telefone_Trabalho.MaxLength = 11
        Me.txt_Telefone_Trabalho.Name = "txt_Telefone_Trabalho"
        Me.txt_Telefone_Trabalho.Size = New System.Drawing.Size(83, 21)
        Me.txt_Telefone_Trabalho.TabIndex = 20
        Me.txt_Telefone_Trabalho.Tag = "tag_Telefone_Trabalho"
        '
        'txt_DDD_Trabalho
        '
        Me.txt_DDD_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DDD_Trabalho.Location = New System.Drawing.Point(172, 401)
        Me.txt_DDD_Trabalho.MaxLength = 2
        Me.txt_DDD_Trabalho.Name = "txt_DDD_Trabalho"
        Me.txt_DDD_Trabalho.Size = New System.Drawing.Size(42, 21)
        Me.txt_DDD_Trabalho.TabIndex = 19
        Me.txt_DDD_Trabalho.Tag = "tag_DDD_Trabalho"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label84.Location = New System.Drawing.Point(83, 405)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(73, 13)
        Me.Label84.TabIndex = 126
        Me.Label84.Tag = "tag_DDD_Trabalho"
        Me.Label84.Text = "DDD Trabalho"
        '
        'lbl_Cidade_Trabalho
        '
        Me.lbl_Cidade_Trabalho.AutoSize = True
        Me.lbl_Cidade_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cidade_Trabalho.Location = New System.Drawing.Point(259, 285)
        Me.lbl_Cidade_Trabalho.Name = "lbl_Cidade_Trabalho"
        Me.lbl_Cidade_Trabalho.Size = New System.Drawing.Size(112, 13)
        Me.lbl_Cidade_Trabalho.TabIndex = 11
        Me.lbl_Cidade_Trabalho.Text = "CIDADE TRABALHO"
        '
        'btn_Cidade_Trabalho
        '
        Me.btn_Cidade_Trabalho.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cidade_Trabalho.Location = New System.Drawing.Point(232, 280)
        Me.btn_Cidade_Trabalho.Name = "btn_Cidade_Trabalho"
        Me.btn_Cidade_Trabalho.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cidade_Trabalho.TabIndex = 14
        Me.btn_Cidade_Trabalho.TabStop = False
        Me.btn_Cidade_Trabalho.Tag = "tag_Cidade_Trabalho"
        Me.btn_Cidade_Trabalho.Text = "..."
        Me.btn_Cidade_Trabalho.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cidade_Trabalho.UseVisualStyleBackColor = True
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.Location = New System.Drawing.Point(71, 285)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(85, 13)
        Me.Label81.TabIndex = 122
        Me.Label81.Tag = "tag_Cidade_Trabalho"
        Me.Label81.Text = "Cidade Trabalho"
        '
        'txt_Cidade_Trabalho
        '
        Me.txt_Cidade_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cidade_Trabalho.Location = New System.Drawing.Point(172, 281)
        Me.txt_Cidade_Trabalho.Name = "txt_Cidade_Trabalho"
        Me.txt_Cidade_Trabalho.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cidade_Trabalho.TabIndex = 13
        Me.txt_Cidade_Trabalho.Tag = "tag_Cidade_Trabalho"
        Me.txt_Cidade_Trabalho.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Endereco_Trabalho
        '
        Me.txt_Endereco_Trabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco_Trabalho.Location = New System.Drawing.Point(172, 305)
        Me.txt_Endereco_Trabalho.MaxLength = 60
        Me.txt_Endereco_Trabalho.Name = "txt_Endereco_Trabalho"
        Me.txt_Endereco_Trabalho.Size = New System.Drawing.Size(532, 21)
        Me.txt_Endereco_Trabalho.TabIndex = 15
        Me.txt_Endereco_Trabalho.Tag = "tag_Endereco_Trabalho"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.Location = New System.Drawing.Point(59, 309)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(97, 13)
        Me.Label82.TabIndex = 121
        Me.Label82.Tag = "tag_Endereco_Trabalho"
        Me.Label82.Text = "Endereço Trabalho"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(135, 43)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(21, 13)
        Me.Label28.TabIndex = 102
        Me.Label28.Tag = "tag_RG"
        Me.Label28.Text = "RG"
        '
        'txt_RG
        '
        Me.txt_RG.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RG.Location = New System.Drawing.Point(172, 39)
        Me.txt_RG.MaxLength = 20
        Me.txt_RG.Name = "txt_RG"
        Me.txt_RG.Size = New System.Drawing.Size(85, 21)
        Me.txt_RG.TabIndex = 1
        Me.txt_RG.Tag = "tag_RG"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(105, 236)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(51, 13)
        Me.Label38.TabIndex = 100
        Me.Label38.Tag = "tag_Profissao"
        Me.Label38.Text = "Profissão"
        '
        'txt_Profissao
        '
        Me.txt_Profissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Profissao.Location = New System.Drawing.Point(172, 232)
        Me.txt_Profissao.MaxLength = 50
        Me.txt_Profissao.Name = "txt_Profissao"
        Me.txt_Profissao.Size = New System.Drawing.Size(335, 21)
        Me.txt_Profissao.TabIndex = 11
        Me.txt_Profissao.Tag = "tag_Profissao"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(88, 211)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(68, 13)
        Me.Label39.TabIndex = 98
        Me.Label39.Tag = "tag_Naturalidade"
        Me.Label39.Text = "Naturalidade"
        '
        'txt_Naturalidade
        '
        Me.txt_Naturalidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Naturalidade.Location = New System.Drawing.Point(172, 207)
        Me.txt_Naturalidade.MaxLength = 50
        Me.txt_Naturalidade.Name = "txt_Naturalidade"
        Me.txt_Naturalidade.Size = New System.Drawing.Size(335, 21)
        Me.txt_Naturalidade.TabIndex = 10
        Me.txt_Naturalidade.Tag = "tag_Naturalidade"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(89, 187)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(67, 13)
        Me.Label30.TabIndex = 97
        Me.Label30.Tag = "tag_Escolaridade"
        Me.Label30.Text = "Escolaridade"
        '
        'txt_Escolaridade
        '
        Me.txt_Escolaridade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Escolaridade.Location = New System.Drawing.Point(172, 183)
        Me.txt_Escolaridade.MaxLength = 50
        Me.txt_Escolaridade.Name = "txt_Escolaridade"
        Me.txt_Escolaridade.Size = New System.Drawing.Size(335, 21)
        Me.txt_Escolaridade.TabIndex = 9
        Me.txt_Escolaridade.Tag = "tag_Escolaridade"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(63, 139)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(93, 13)
        Me.Label31.TabIndex = 96
        Me.Label31.Tag = "tag_EmpresaTrabalho"
        Me.Label31.Text = "Empresa Trabalho"
        '
        'txt_EmpresaTrabalho
        '
        Me.txt_EmpresaTrabalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_EmpresaTrabalho.Location = New System.Drawing.Point(172, 135)
        Me.txt_EmpresaTrabalho.MaxLength = 100
        Me.txt_EmpresaTrabalho.Name = "txt_EmpresaTrabalho"
        Me.txt_EmpresaTrabalho.Size = New System.Drawing.Size(335, 21)
        Me.txt_EmpresaTrabalho.TabIndex = 7
        Me.txt_EmpresaTrabalho.Tag = "tag_EmpresaTrabalho"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(129, 115)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(27, 13)
        Me.Label33.TabIndex = 94
        Me.Label33.Tag = "tag_Mae"
        Me.Label33.Text = "Mãe"
        '
        'txt_Mae
        '
        Me.txt_Mae.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Mae.Location = New System.Drawing.Point(172, 111)
        Me.txt_Mae.MaxLength = 100
        Me.txt_Mae.Name = "txt_Mae"
        Me.txt_Mae.Size = New System.Drawing.Size(335, 21)
        Me.txt_Mae.TabIndex = 6
        Me.txt_Mae.Tag = "tag_Mae"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(135, 91)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(21, 13)
        Me.Label34.TabIndex = 93
        Me.Label34.Tag = "tag_Pai"
        Me.Label34.Text = "Pai"
        '
        'txt_Pai
        '
        Me.txt_Pai.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Pai.Location = New System.Drawing.Point(172, 87)
        Me.txt_Pai.MaxLength = 100
        Me.txt_Pai.Name = "txt_Pai"
        Me.txt_Pai.Size = New System.Drawing.Size(335, 21)
        Me.txt_Pai.TabIndex = 5
        Me.txt_Pai.Tag = "tag_Pai"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(76, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(80, 13)
        Me.Label18.TabIndex = 92
        Me.Label18.Tag = "tag_DtNascimento"
        Me.Label18.Text = "Dt. Nascimento"

    End Sub

End Class
