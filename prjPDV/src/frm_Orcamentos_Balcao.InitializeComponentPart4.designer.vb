Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    'NOTA: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim dataGridViewCellStyle_Detalhamento_Column1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_CD_ITEM As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_CD_MATERIAL As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_DS_MATERIAL As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_DS_UNIDADE As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_NR_QUANTIDADE As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_VL_VENDA As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_VL_DESCONTO_RATEADO As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle_Detalhamento_PR_LUCRO_CALCULADO As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()

        Me.pnl_Lancamento.Name = "pnl_Lancamento"
        Me.pnl_Lancamento.Size = New System.Drawing.Size(229, 24)
        Me.pnl_Lancamento.TabIndex = 11
        '
        'txt_Codigo
        '
        Me.txt_Codigo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Codigo.Location = New System.Drawing.Point(123, 2)
        Me.txt_Codigo.MaxLength = 9
        Me.txt_Codigo.Name = "txt_Codigo"
        Me.txt_Codigo.Size = New System.Drawing.Size(60, 21)
        Me.txt_Codigo.TabIndex = 5
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(35, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "LANÇAMENTO"
        '
        'stb_Usuarios
        '
        Me.stb_Usuarios.Dock = System.Windows.Forms.DockStyle.Top
        Me.stb_Usuarios.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ed_DtCadastro, Me.lbl_DtCadastro, Me.ed_Usuario_Cadastro, Me.lbl_Usuario, Me.ed_DtAtualizacao, Me.lbl_DtAtualizacao, Me.ed_Usuario_Atualizou, Me.lbl_UsuarioAt, Me.ToolStripStatusLabel1, Me.lbl_Usuarios_Autorizacoes, Me.lab_UsuarioAutorizou_Credito, Me.ed_UsuarioAutorizou_Credito, Me.lbl_UsuarioAutorizou_Credito})
        Me.stb_Usuarios.Location = New System.Drawing.Point(0, 0)
        Me.stb_Usuarios.Name = "stb_Usuarios"
        Me.stb_Usuarios.Size = New System.Drawing.Size(1442, 22)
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
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(16, 17)
        Me.ToolStripStatusLabel1.Text = " | "
        '
        'lbl_Usuarios_Autorizacoes
        '
        Me.lbl_Usuarios_Autorizacoes.AutoSize = False
        Me.lbl_Usuarios_Autorizacoes.Name = "lbl_Usuarios_Autorizacoes"
        Me.lbl_Usuarios_Autorizacoes.Size = New System.Drawing.Size(111, 17)
        Me.lbl_Usuarios_Autorizacoes.Visible = False
        '
        'lab_UsuarioAutorizou_Credito
        '
        Me.lab_UsuarioAutorizou_Credito.Name = "lab_UsuarioAutorizou_Credito"
        Me.lab_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(68, 17)
        Me.lab_UsuarioAutorizou_Credito.Text = " Autorizado"
        '
        'ed_UsuarioAutorizou_Credito
        '
        Me.ed_UsuarioAutorizou_Credito.Name = "ed_UsuarioAutorizou_Credito"
        Me.ed_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(31, 17)
        Me.ed_UsuarioAutorizou_Credito.Text = " por "
        '
        'lbl_UsuarioAutorizou_Credito
        '
        Me.lbl_UsuarioAutorizou_Credito.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UsuarioAutorizou_Credito.Name = "lbl_UsuarioAutorizou_Credito"
        Me.lbl_UsuarioAutorizou_Credito.Size = New System.Drawing.Size(110, 17)
        Me.lbl_UsuarioAutorizou_Credito.Text = "Usuário Autorizou "
        '
        'pnl_Principal_Item
        '
        Me.pnl_Principal_Item.Controls.Add(Me.pnl_Dados_Item_Direita)
        Me.pnl_Principal_Item.Controls.Add(Me.pnl_Dados_Esquerda_Itens)
        Me.pnl_Principal_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal_Item.Location = New System.Drawing.Point(0, 267)
        Me.pnl_Principal_Item.Name = "pnl_Principal_Item"
        Me.pnl_Principal_Item.Size = New System.Drawing.Size(1444, 105)
        Me.pnl_Principal_Item.TabIndex = 5
        '
        'pnl_Dados_Item_Direita
        '
        Me.pnl_Dados_Item_Direita.Controls.Add(Me.pnl_Dimensoes)
        Me.pnl_Dados_Item_Direita.Controls.Add(Me.pnl_Tabela_Preco_Item)
        Me.pnl_Dados_Item_Direita.Controls.Add(Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes)
        Me.pnl_Dados_Item_Direita.Controls.Add(Me.pnl_VlDesconto_PrDesconto_Item)
        Me.pnl_Dados_Item_Direita.Controls.Add(Me.pnl_Un_Estoque_Motivo_Preco)
        Me.pnl_Dados_Item_Direita.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Dados_Item_Direita.Location = New System.Drawing.Point(436, 0)
        Me.pnl_Dados_Item_Direita.Name = "pnl_Dados_Item_Direita"
        Me.pnl_Dados_Item_Direita.Size = New System.Drawing.Size(1008, 105)
        Me.pnl_Dados_Item_Direita.TabIndex = 5
        '
        'pnl_Dimensoes
        '
        Me.pnl_Dimensoes.Controls.Add(Me.lbl_NrAltura)
        Me.pnl_Dimensoes.Controls.Add(Me.lbl_NrLargura)
        Me.pnl_Dimensoes.Controls.Add(Me.lbl_NrMetro_Quadrado)
        Me.pnl_Dimensoes.Controls.Add(Me.lbl_NrMetro_Quadrado_Calculado)
        Me.pnl_Dimensoes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Dimensoes.Location = New System.Drawing.Point(282, 72)
        Me.pnl_Dimensoes.Name = "pnl_Dimensoes"
        Me.pnl_Dimensoes.Size = New System.Drawing.Size(726, 33)
        Me.pnl_Dimensoes.TabIndex = 24
        '
        'lbl_NrAltura
        '
        Me.lbl_NrAltura.AutoSize = True
        Me.lbl_NrAltura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrAltura.Location = New System.Drawing.Point(71, 6)
        Me.lbl_NrAltura.Name = "lbl_NrAltura"
        Me.lbl_NrAltura.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrAltura.TabIndex = 271
        Me.lbl_NrAltura.Text = "00000"
        Me.lbl_NrAltura.Visible = False
        '
        'lbl_NrLargura
        '
        Me.lbl_NrLargura.AutoSize = True
        Me.lbl_NrLargura.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrLargura.Location = New System.Drawing.Point(182, 6)
        Me.lbl_NrLargura.Name = "lbl_NrLargura"
        Me.lbl_NrLargura.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrLargura.TabIndex = 272
        Me.lbl_NrLargura.Text = "00000"
        Me.lbl_NrLargura.Visible = False
        '
        'lbl_NrMetro_Quadrado
        '
        Me.lbl_NrMetro_Quadrado.AutoSize = True
        Me.lbl_NrMetro_Quadrado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrMetro_Quadrado.Location = New System.Drawing.Point(293, 6)
        Me.lbl_NrMetro_Quadrado.Name = "lbl_NrMetro_Quadrado"
        Me.lbl_NrMetro_Quadrado.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrMetro_Quadrado.TabIndex = 273
        Me.lbl_NrMetro_Quadrado.Text = "00000"
        Me.lbl_NrMetro_Quadrado.Visible = False
        '
        'lbl_NrMetro_Quadrado_Calculado
        '
        Me.lbl_NrMetro_Quadrado_Calculado.AutoSize = True
        Me.lbl_NrMetro_Quadrado_Calculado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NrMetro_Quadrado_Calculado.Location = New System.Drawing.Point(404, 6)
        Me.lbl_NrMetro_Quadrado_Calculado.Name = "lbl_NrMetro_Quadrado_Calculado"
        Me.lbl_NrMetro_Quadrado_Calculado.Size = New System.Drawing.Size(42, 13)
        Me.lbl_NrMetro_Quadrado_Calculado.TabIndex = 274
        Me.lbl_NrMetro_Quadrado_Calculado.Text = "00000"
        Me.lbl_NrMetro_Quadrado_Calculado.Visible = False
        '
        'pnl_Tabela_Preco_Item
        '
        Me.pnl_Tabela_Preco_Item.Controls.Add(Me.txt_OBS_Item)
        Me.pnl_Tabela_Preco_Item.Controls.Add(Me.label39)
        Me.pnl_Tabela_Preco_Item.Controls.Add(Me.lbl_ID)
        Me.pnl_Tabela_Preco_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Tabela_Preco_Item.Enabled = False
        Me.pnl_Tabela_Preco_Item.Location = New System.Drawing.Point(0, 72)
        Me.pnl_Tabela_Preco_Item.Name = "pnl_Tabela_Preco_Item"
        Me.pnl_Tabela_Preco_Item.Size = New System.Drawing.Size(282, 33)
        Me.pnl_Tabela_Preco_Item.TabIndex = 23
        Me.pnl_Tabela_Preco_Item.Visible = False
        '
        'txt_OBS_Item
        '
        Me.txt_OBS_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS_Item.Location = New System.Drawing.Point(166, 2)
        Me.txt_OBS_Item.Name = "txt_OBS_Item"
        Me.txt_OBS_Item.Size = New System.Drawing.Size(85, 21)
        Me.txt_OBS_Item.TabIndex = 216
        '
        'label39
        '
        Me.label39.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label39.Location = New System.Drawing.Point(21, 6)
        Me.label39.Name = "label39"
        Me.label39.Size = New System.Drawing.Size(91, 13)
        Me.label39.TabIndex = 215
        Me.label39.Text = "TABELA PRECO"
        '
        'lbl_ID
        '
        Me.lbl_ID.AutoSize = True
        Me.lbl_ID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ID.Location = New System.Drawing.Point(118, 6)
        Me.lbl_ID.Name = "lbl_ID"
        Me.lbl_ID.Size = New System.Drawing.Size(42, 13)
        Me.lbl_ID.TabIndex = 214
        Me.lbl_ID.Text = "00000"
        '
        'pnl_VlDescontoItem_PrComissaoItem_Dimensoes
        '
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Controls.Add(Me.pnl_PrComissao_Item)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Controls.Add(Me.pnl_VlCusto_Item)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Controls.Add(Me.Panel6)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Controls.Add(Me.Panel7)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Location = New System.Drawing.Point(0, 48)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Name = "pnl_VlDescontoItem_PrComissaoItem_Dimensoes"
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.Size = New System.Drawing.Size(1008, 24)
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.TabIndex = 17
        '
        'pnl_PrComissao_Item
        '
        Me.pnl_PrComissao_Item.Controls.Add(Me.lab_PrComissao)
        Me.pnl_PrComissao_Item.Controls.Add(Me.txt_PrComissao)
        Me.pnl_PrComissao_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_PrComissao_Item.Location = New System.Drawing.Point(612, 0)
        Me.pnl_PrComissao_Item.Name = "pnl_PrComissao_Item"
        Me.pnl_PrComissao_Item.Size = New System.Drawing.Size(282, 24)
        Me.pnl_PrComissao_Item.TabIndex = 23
        Me.pnl_PrComissao_Item.Tag = "tag_PrComissao_Item"
        '
        'lab_PrComissao
        '
        Me.lab_PrComissao.AutoSize = True
        Me.lab_PrComissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrComissao.Location = New System.Drawing.Point(7, 6)
        Me.lab_PrComissao.Name = "lab_PrComissao"
        Me.lab_PrComissao.Size = New System.Drawing.Size(102, 13)
        Me.lab_PrComissao.TabIndex = 219
        Me.lab_PrComissao.Tag = "tag_PrComissao_Item"
        Me.lab_PrComissao.Text = "% COMISSÃO ITEM"
        '
        'txt_PrComissao
        '
        Me.txt_PrComissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrComissao.Location = New System.Drawing.Point(124, 2)
        Me.txt_PrComissao.Name = "txt_PrComissao"
        Me.txt_PrComissao.Size = New System.Drawing.Size(70, 21)
        Me.txt_PrComissao.TabIndex = 218
        Me.txt_PrComissao.Tag = "tag_PrComissao_Item"
        Me.txt_PrComissao.Text = "0,00"
        Me.txt_PrComissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_VlCusto_Item
        '
        Me.pnl_VlCusto_Item.Controls.Add(Me.lab_VlCusto)
        Me.pnl_VlCusto_Item.Controls.Add(Me.txt_VlCusto)
        Me.pnl_VlCusto_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlCusto_Item.Location = New System.Drawing.Point(388, 0)
        Me.pnl_VlCusto_Item.Name = "pnl_VlCusto_Item"
        Me.pnl_VlCusto_Item.Size = New System.Drawing.Size(224, 24)
        Me.pnl_VlCusto_Item.TabIndex = 22
        Me.pnl_VlCusto_Item.Tag = "tag_VlCusto_Item"
        '
        'lab_VlCusto
        '
        Me.lab_VlCusto.AutoSize = True
        Me.lab_VlCusto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlCusto.Location = New System.Drawing.Point(11, 6)
        Me.lab_VlCusto.Name = "lab_VlCusto"
        Me.lab_VlCusto.Size = New System.Drawing.Size(86, 13)
        Me.lab_VlCusto.TabIndex = 217
        Me.lab_VlCusto.Tag = "tag_VlCusto_Item"
        Me.lab_VlCusto.Text = "VL. CUSTO ITEM"
        '
        'txt_VlCusto
        '
        Me.txt_VlCusto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlCusto.Location = New System.Drawing.Point(104, 2)
        Me.txt_VlCusto.Name = "txt_VlCusto"
        Me.txt_VlCusto.Size = New System.Drawing.Size(70, 21)
        Me.txt_VlCusto.TabIndex = 216
        Me.txt_VlCusto.Tag = "tag_VlCusto_Item"
        Me.txt_VlCusto.Text = "0,00"
        Me.txt_VlCusto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label33)
        Me.Panel6.Controls.Add(Me.txtPercentualAcrescimo)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel6.Location = New System.Drawing.Point(198, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(190, 24)
        Me.Panel6.TabIndex = 21
        Me.Panel6.Tag = "tag_PrDesconto_Item"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(1, 6)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(108, 13)
        Me.Label33.TabIndex = 11
        Me.Label33.Tag = "tag_PrDesconto_Item"
        Me.Label33.Text = "% ACRESCIMO ITEM"
        '
        'txtPercentualAcrescimo
        '
        Me.txtPercentualAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPercentualAcrescimo.Location = New System.Drawing.Point(113, 2)
        Me.txtPercentualAcrescimo.Name = "txtPercentualAcrescimo"
        Me.txtPercentualAcrescimo.Size = New System.Drawing.Size(70, 21)
        Me.txtPercentualAcrescimo.TabIndex = 10
        Me.txtPercentualAcrescimo.Tag = "tag_PrDesconto_Item"
        Me.txtPercentualAcrescimo.Text = "0,00"
        Me.txtPercentualAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label34)
        Me.Panel7.Controls.Add(Me.txtValorAcrescimo)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(198, 24)
        Me.Panel7.TabIndex = 20
        Me.Panel7.Tag = "tag_VlDesconto_Item"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(0, 6)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(112, 13)
        Me.Label34.TabIndex = 9
        Me.Label34.Tag = "tag_VlDesconto_Item"
        Me.Label34.Text = "VL. ACRÉSCIMO ITEM"
        '
        'txtValorAcrescimo
        '
        Me.txtValorAcrescimo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorAcrescimo.Location = New System.Drawing.Point(124, 2)
        Me.txtValorAcrescimo.Name = "txtValorAcrescimo"
        Me.txtValorAcrescimo.Size = New System.Drawing.Size(70, 21)
        Me.txtValorAcrescimo.TabIndex = 8
        Me.txtValorAcrescimo.Tag = "tag_VlDesconto_Item"
        Me.txtValorAcrescimo.Text = "0,00"
        Me.txtValorAcrescimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_VlDesconto_PrDesconto_Item
        '
        Me.pnl_VlDesconto_PrDesconto_Item.Controls.Add(Me.pnl_Item)
        Me.pnl_VlDesconto_PrDesconto_Item.Controls.Add(Me.pnl_VlTotal_Item)
        Me.pnl_VlDesconto_PrDesconto_Item.Controls.Add(Me.pnl_PrDesconto_Item)
        Me.pnl_VlDesconto_PrDesconto_Item.Controls.Add(Me.pnl_VlDesconto_Item)
        Me.pnl_VlDesconto_PrDesconto_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_VlDesconto_PrDesconto_Item.Location = New System.Drawing.Point(0, 24)
        Me.pnl_VlDesconto_PrDesconto_Item.Name = "pnl_VlDesconto_PrDesconto_Item"
        Me.pnl_VlDesconto_PrDesconto_Item.Size = New System.Drawing.Size(1008, 24)
        Me.pnl_VlDesconto_PrDesconto_Item.TabIndex = 16
        '
        'pnl_Item
        '
        Me.pnl_Item.Controls.Add(Me.ed_Item)
        Me.pnl_Item.Controls.Add(Me.Label3)
        Me.pnl_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Item.Location = New System.Drawing.Point(612, 0)
        Me.pnl_Item.Name = "pnl_Item"
        Me.pnl_Item.Size = New System.Drawing.Size(282, 24)
        Me.pnl_Item.TabIndex = 21
        '
        'ed_Item
        '
        Me.ed_Item.BackColor = System.Drawing.SystemColors.Window
        Me.ed_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Item.Location = New System.Drawing.Point(124, 2)
        Me.ed_Item.Name = "ed_Item"
        Me.ed_Item.Size = New System.Drawing.Size(85, 21)
        Me.ed_Item.TabIndex = 195
        Me.ed_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ed_Item.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(74, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 196
        Me.Label3.Text = "ITEM"
        Me.Label3.Visible = False
        '
        'pnl_VlTotal_Item
        '
        Me.pnl_VlTotal_Item.Controls.Add(Me.Label6)
        Me.pnl_VlTotal_Item.Controls.Add(Me.ed_VlTotal)
        Me.pnl_VlTotal_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlTotal_Item.Location = New System.Drawing.Point(388, 0)
        Me.pnl_VlTotal_Item.Name = "pnl_VlTotal_Item"
        Me.pnl_VlTotal_Item.Size = New System.Drawing.Size(224, 24)
        Me.pnl_VlTotal_Item.TabIndex = 20
        Me.pnl_VlTotal_Item.Tag = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(4, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "VL. TOTAL ITEM"
        '
        'ed_VlTotal
        '
        Me.ed_VlTotal.Enabled = False
        Me.ed_VlTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal.Location = New System.Drawing.Point(104, 2)
        Me.ed_VlTotal.Name = "ed_VlTotal"
        Me.ed_VlTotal.Size = New System.Drawing.Size(70, 21)
        Me.ed_VlTotal.TabIndex = 12
        Me.ed_VlTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_PrDesconto_Item
        '
        Me.pnl_PrDesconto_Item.Controls.Add(Me.lab_PrDesconto_Item)
        Me.pnl_PrDesconto_Item.Controls.Add(Me.txt_PrDesconto_Item)
        Me.pnl_PrDesconto_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_PrDesconto_Item.Location = New System.Drawing.Point(198, 0)
        Me.pnl_PrDesconto_Item.Name = "pnl_PrDesconto_Item"
        Me.pnl_PrDesconto_Item.Size = New System.Drawing.Size(190, 24)
        Me.pnl_PrDesconto_Item.TabIndex = 16
        Me.pnl_PrDesconto_Item.Tag = "tag_PrDesconto_Item"
        '
        'lab_PrDesconto_Item
        '
        Me.lab_PrDesconto_Item.AutoSize = True
        Me.lab_PrDesconto_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrDesconto_Item.Location = New System.Drawing.Point(6, 6)
        Me.lab_PrDesconto_Item.Name = "lab_PrDesconto_Item"
        Me.lab_PrDesconto_Item.Size = New System.Drawing.Size(103, 13)
        Me.lab_PrDesconto_Item.TabIndex = 11
        Me.lab_PrDesconto_Item.Tag = "tag_PrDesconto_Item"
        Me.lab_PrDesconto_Item.Text = "% DESCONTO ITEM"
        '
        'txt_PrDesconto_Item
        '
        Me.txt_PrDesconto_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto_Item.Location = New System.Drawing.Point(113, 2)
        Me.txt_PrDesconto_Item.Name = "txt_PrDesconto_Item"
        Me.txt_PrDesconto_Item.Size = New System.Drawing.Size(70, 21)
        Me.txt_PrDesconto_Item.TabIndex = 10
        Me.txt_PrDesconto_Item.Tag = "tag_PrDesconto_Item"
        Me.txt_PrDesconto_Item.Text = "0,00"
        Me.txt_PrDesconto_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_VlDesconto_Item
        '
        Me.pnl_VlDesconto_Item.Controls.Add(Me.lab_VlDesconto_Item)
        Me.pnl_VlDesconto_Item.Controls.Add(Me.txt_VlDesconto_Item)
        Me.pnl_VlDesconto_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlDesconto_Item.Location = New System.Drawing.Point(0, 0)
        Me.pnl_VlDesconto_Item.Name = "pnl_VlDesconto_Item"
        Me.pnl_VlDesconto_Item.Size = New System.Drawing.Size(198, 24)
        Me.pnl_VlDesconto_Item.TabIndex = 15
        Me.pnl_VlDesconto_Item.Tag = "tag_VlDesconto_Item"
        '
        'lab_VlDesconto_Item
        '
        Me.lab_VlDesconto_Item.AutoSize = True
        Me.lab_VlDesconto_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlDesconto_Item.Location = New System.Drawing.Point(5, 6)
        Me.lab_VlDesconto_Item.Name = "lab_VlDesconto_Item"
        Me.lab_VlDesconto_Item.Size = New System.Drawing.Size(107, 13)
        Me.lab_VlDesconto_Item.TabIndex = 9
        Me.lab_VlDesconto_Item.Tag = "tag_VlDesconto_Item"
        Me.lab_VlDesconto_Item.Text = "VL. DESCONTO ITEM"
        '
        'txt_VlDesconto_Item
        '
        Me.txt_VlDesconto_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto_Item.Location = New System.Drawing.Point(124, 2)
        Me.txt_VlDesconto_Item.Name = "txt_VlDesconto_Item"
        Me.txt_VlDesconto_Item.Size = New System.Drawing.Size(70, 21)
        Me.txt_VlDesconto_Item.TabIndex = 8
        Me.txt_VlDesconto_Item.Tag = "tag_VlDesconto_Item"
        Me.txt_VlDesconto_Item.Text = "0,00"
        Me.txt_VlDesconto_Item.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_Un_Estoque_Motivo_Preco
        '
        Me.pnl_Un_Estoque_Motivo_Preco.Controls.Add(Me.pnl_Motivo)
        Me.pnl_Un_Estoque_Motivo_Preco.Controls.Add(Me.pnl_Unidade_Estoque_DescontoCascata)
        Me.pnl_Un_Estoque_Motivo_Preco.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Un_Estoque_Motivo_Preco.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Un_Estoque_Motivo_Preco.Name = "pnl_Un_Estoque_Motivo_Preco"
        Me.pnl_Un_Estoque_Motivo_Preco.Size = New System.Drawing.Size(1008, 24)
        Me.pnl_Un_Estoque_Motivo_Preco.TabIndex = 15
        '
        'pnl_Motivo
        '
        Me.pnl_Motivo.Controls.Add(Me.lbl_Tabela_Preco)
        Me.pnl_Motivo.Controls.Add(Me.txt_Motivo_VlUnitario)
        Me.pnl_Motivo.Controls.Add(Me.lab_Motivo_VlUnitario)
        Me.pnl_Motivo.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Motivo.Location = New System.Drawing.Point(388, 0)
        Me.pnl_Motivo.Name = "pnl_Motivo"
        Me.pnl_Motivo.Size = New System.Drawing.Size(420, 24)
        Me.pnl_Motivo.TabIndex = 15
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(258, 6)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Tabela_Preco.TabIndex = 209
        Me.lbl_Tabela_Preco.Text = "CODIGO TABELA PRECO"
        Me.lbl_Tabela_Preco.Visible = False
        '
        'txt_Motivo_VlUnitario
        '
        Me.txt_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Motivo_VlUnitario.Location = New System.Drawing.Point(77, 2)
        Me.txt_Motivo_VlUnitario.Name = "txt_Motivo_VlUnitario"
        Me.txt_Motivo_VlUnitario.Size = New System.Drawing.Size(177, 21)
        Me.txt_Motivo_VlUnitario.TabIndex = 207
        Me.txt_Motivo_VlUnitario.Visible = False
        '
        'lab_Motivo_VlUnitario
        '
        Me.lab_Motivo_VlUnitario.AutoSize = True
        Me.lab_Motivo_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Motivo_VlUnitario.Location = New System.Drawing.Point(10, 6)
        Me.lab_Motivo_VlUnitario.Name = "lab_Motivo_VlUnitario"
        Me.lab_Motivo_VlUnitario.Size = New System.Drawing.Size(52, 13)
        Me.lab_Motivo_VlUnitario.TabIndex = 208
        Me.lab_Motivo_VlUnitario.Text = "MOTIVO"
        Me.lab_Motivo_VlUnitario.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lab_Motivo_VlUnitario.Visible = False
        '
        'pnl_Unidade_Estoque_DescontoCascata
        '
        Me.pnl_Unidade_Estoque_DescontoCascata.Controls.Add(Me.lbl_Desconto_especial)
        Me.pnl_Unidade_Estoque_DescontoCascata.Controls.Add(Me.lbl_PrDesconto_Cascata_Item)
        Me.pnl_Unidade_Estoque_DescontoCascata.Controls.Add(Me.lbl_Estoque)
        Me.pnl_Unidade_Estoque_DescontoCascata.Controls.Add(Me.lbl_Unidade)
        Me.pnl_Unidade_Estoque_DescontoCascata.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Unidade_Estoque_DescontoCascata.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Unidade_Estoque_DescontoCascata.Name = "pnl_Unidade_Estoque_DescontoCascata"
        Me.pnl_Unidade_Estoque_DescontoCascata.Size = New System.Drawing.Size(388, 24)
        Me.pnl_Unidade_Estoque_DescontoCascata.TabIndex = 14
        '
        'lbl_Desconto_especial
        '
        Me.lbl_Desconto_especial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Desconto_especial.Location = New System.Drawing.Point(244, 5)
        Me.lbl_Desconto_especial.Name = "lbl_Desconto_especial"
        Me.lbl_Desconto_especial.Size = New System.Drawing.Size(141, 13)
        Me.lbl_Desconto_especial.TabIndex = 273
        Me.lbl_Desconto_especial.Text = "DESCONTO ESPECIAL"
        Me.lbl_Desconto_especial.Visible = False
        '
        'lbl_PrDesconto_Cascata_Item
        '
        Me.lbl_PrDesconto_Cascata_Item.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata_Item.Location = New System.Drawing.Point(151, 6)
        Me.lbl_PrDesconto_Cascata_Item.Name = "lbl_PrDesconto_Cascata_Item"
        Me.lbl_PrDesconto_Cascata_Item.Size = New System.Drawing.Size(43, 13)
        Me.lbl_PrDesconto_Cascata_Item.TabIndex = 272
        Me.lbl_PrDesconto_Cascata_Item.Text = "0,00"
        Me.lbl_PrDesconto_Cascata_Item.Visible = False
        '
        'lbl_Estoque
        '
        Me.lbl_Estoque.AutoSize = True
        Me.lbl_Estoque.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Estoque.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Estoque.Location = New System.Drawing.Point(76, 6)
        Me.lbl_Estoque.Name = "lbl_Estoque"
        Me.lbl_Estoque.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Estoque.TabIndex = 19
        Me.lbl_Estoque.Text = "ESTOQUE"
        Me.lbl_Estoque.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Unidade
        '
        Me.lbl_Unidade.AutoSize = True
        Me.lbl_Unidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Unidade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Unidade.Location = New System.Drawing.Point(10, 6)
        Me.lbl_Unidade.Name = "lbl_Unidade"
        Me.lbl_Unidade.Size = New System.Drawing.Size(57, 13)
        Me.lbl_Unidade.TabIndex = 18
        Me.lbl_Unidade.Text = "UNIDADE"
        Me.lbl_Unidade.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Dados_Esquerda_Itens
        '
        Me.pnl_Dados_Esquerda_Itens.Controls.Add(Me.pnl_TipoEmbalagem_Item)
        Me.pnl_Dados_Esquerda_Itens.Controls.Add(Me.pnl_Quantidade_VlUnitario_Item)
        Me.pnl_Dados_Esquerda_Itens.Controls.Add(Me.pnl_Produto_Item)
        Me.pnl_Dados_Esquerda_Itens.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Dados_Esquerda_Itens.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Dados_Esquerda_Itens.Name = "pnl_Dados_Esquerda_Itens"
        Me.pnl_Dados_Esquerda_Itens.Size = New System.Drawing.Size(436, 105)
        Me.pnl_Dados_Esquerda_Itens.TabIndex = 0
        '
        'pnl_TipoEmbalagem_Item
        '
        Me.pnl_TipoEmbalagem_Item.Controls.Add(Me.txt_Tipo_Embalagem)
        Me.pnl_TipoEmbalagem_Item.Controls.Add(Me.btn_Tipo_Embalagem)
        Me.pnl_TipoEmbalagem_Item.Controls.Add(Me.lbl_Tipo_Embalagem)
        Me.pnl_TipoEmbalagem_Item.Controls.Add(Me.lab_Tipo_Embalagem)
        Me.pnl_TipoEmbalagem_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_TipoEmbalagem_Item.Location = New System.Drawing.Point(0, 48)
        Me.pnl_TipoEmbalagem_Item.Name = "pnl_TipoEmbalagem_Item"
        Me.pnl_TipoEmbalagem_Item.Size = New System.Drawing.Size(436, 24)
        Me.pnl_TipoEmbalagem_Item.TabIndex = 12
        Me.pnl_TipoEmbalagem_Item.Tag = "tag_Tipo_Embalagem_Item"
        '
        'txt_Tipo_Embalagem
        '
        Me.txt_Tipo_Embalagem.Enabled = False
        Me.txt_Tipo_Embalagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Embalagem.Location = New System.Drawing.Point(123, 2)
        Me.txt_Tipo_Embalagem.Name = "txt_Tipo_Embalagem"
        Me.txt_Tipo_Embalagem.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Embalagem.TabIndex = 213
        Me.txt_Tipo_Embalagem.Tag = "tag_Tipo_Embalagem_Item"
        Me.txt_Tipo_Embalagem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Tipo_Embalagem
        '
        Me.btn_Tipo_Embalagem.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Embalagem.Location = New System.Drawing.Point(184, 1)
        Me.btn_Tipo_Embalagem.Name = "btn_Tipo_Embalagem"
        Me.btn_Tipo_Embalagem.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Embalagem.TabIndex = 214
        Me.btn_Tipo_Embalagem.TabStop = False
        Me.btn_Tipo_Embalagem.Tag = "tag_Tipo_Embalagem_Item"
        Me.btn_Tipo_Embalagem.Text = "..."
        Me.btn_Tipo_Embalagem.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Embalagem.UseVisualStyleBackColor = True
        '
        'lbl_Tipo_Embalagem
        '
        Me.lbl_Tipo_Embalagem.AutoSize = True
        Me.lbl_Tipo_Embalagem.Enabled = False
        Me.lbl_Tipo_Embalagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Embalagem.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Tipo_Embalagem.Name = "lbl_Tipo_Embalagem"
        Me.lbl_Tipo_Embalagem.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Tipo_Embalagem.TabIndex = 215
        Me.lbl_Tipo_Embalagem.Text = "TIPO EMBALAGEM"
        '
        'lab_Tipo_Embalagem
        '
        Me.lab_Tipo_Embalagem.AutoSize = True
        Me.lab_Tipo_Embalagem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Tipo_Embalagem.Location = New System.Drawing.Point(6, 6)
        Me.lab_Tipo_Embalagem.Name = "lab_Tipo_Embalagem"
        Me.lab_Tipo_Embalagem.Size = New System.Drawing.Size(110, 13)
        Me.lab_Tipo_Embalagem.TabIndex = 216
        Me.lab_Tipo_Embalagem.Tag = "tag_Tipo_Embalagem_Item"
        Me.lab_Tipo_Embalagem.Text = "TIPO DE EMBALAGEM"
        '
        'pnl_Quantidade_VlUnitario_Item
        '
        Me.pnl_Quantidade_VlUnitario_Item.Controls.Add(Me.pnl_VlUnitario)
        Me.pnl_Quantidade_VlUnitario_Item.Controls.Add(Me.pnl_Quantidade_Item)
        Me.pnl_Quantidade_VlUnitario_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Quantidade_VlUnitario_Item.Location = New System.Drawing.Point(0, 24)
        Me.pnl_Quantidade_VlUnitario_Item.Name = "pnl_Quantidade_VlUnitario_Item"
        Me.pnl_Quantidade_VlUnitario_Item.Size = New System.Drawing.Size(436, 24)
        Me.pnl_Quantidade_VlUnitario_Item.TabIndex = 11
        '
        'pnl_VlUnitario
        '
        Me.pnl_VlUnitario.Controls.Add(Me.txt_VlUnitario)
        Me.pnl_VlUnitario.Controls.Add(Me.Label5)
        Me.pnl_VlUnitario.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_VlUnitario.Location = New System.Drawing.Point(229, 0)
        Me.pnl_VlUnitario.Name = "pnl_VlUnitario"
        Me.pnl_VlUnitario.Size = New System.Drawing.Size(207, 24)
        Me.pnl_VlUnitario.TabIndex = 14
        '
        'txt_VlUnitario
        '
        Me.txt_VlUnitario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlUnitario.Location = New System.Drawing.Point(95, 2)
        Me.txt_VlUnitario.Name = "txt_VlUnitario"
        Me.txt_VlUnitario.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlUnitario.TabIndex = 6
        Me.txt_VlUnitario.Tag = ""
        Me.txt_VlUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Tag = ""
        Me.Label5.Text = "VL. UNITÁRIO"
        '
        'pnl_Quantidade_Item
        '
        Me.pnl_Quantidade_Item.Controls.Add(Me.txt_NrQuantidade)
        Me.pnl_Quantidade_Item.Controls.Add(Me.Label4)
        Me.pnl_Quantidade_Item.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Quantidade_Item.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Quantidade_Item.Name = "pnl_Quantidade_Item"
        Me.pnl_Quantidade_Item.Size = New System.Drawing.Size(229, 24)
        Me.pnl_Quantidade_Item.TabIndex = 13
        '
        'txt_NrQuantidade
        '
        Me.txt_NrQuantidade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrQuantidade.Location = New System.Drawing.Point(123, 2)
        Me.txt_NrQuantidade.Name = "txt_NrQuantidade"
        Me.txt_NrQuantidade.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrQuantidade.TabIndex = 197
        Me.txt_NrQuantidade.Tag = ""
        Me.txt_NrQuantidade.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(36, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 198
        Me.Label4.Tag = ""
        Me.Label4.Text = "QUANTIDADE"
        '
        'pnl_Produto_Item
        '
        Me.pnl_Produto_Item.Controls.Add(Me.Label9)
        Me.pnl_Produto_Item.Controls.Add(Me.txt_Produto)
        Me.pnl_Produto_Item.Controls.Add(Me.btn_Produto)
        Me.pnl_Produto_Item.Controls.Add(Me.lbl_Produto)
        Me.pnl_Produto_Item.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Produto_Item.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Produto_Item.Name = "pnl_Produto_Item"
        Me.pnl_Produto_Item.Size = New System.Drawing.Size(436, 24)
        Me.pnl_Produto_Item.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(55, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 13)
        Me.Label9.TabIndex = 223
        Me.Label9.Tag = ""
        Me.Label9.Text = "PRODUTO"
        '
        'txt_Produto
        '
        Me.txt_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(123, 2)
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(60, 21)
        Me.txt_Produto.TabIndex = 219
        Me.txt_Produto.Tag = ""
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(184, 1)
        Me.btn_Produto.Name = "btn_Produto"
        Me.btn_Produto.Size = New System.Drawing.Size(25, 23)
        Me.btn_Produto.TabIndex = 220
        Me.btn_Produto.Tag = ""
        Me.btn_Produto.Text = "..."
        Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Produto.UseVisualStyleBackColor = True
        '
        'lbl_Produto
        '
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Produto.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(218, 13)
        Me.lbl_Produto.TabIndex = 221
        Me.lbl_Produto.Tag = ""
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'dgv_Detalhamento
        '
        Me.dgv_Detalhamento.AllowUserToAddRows = False
        Me.dgv_Detalhamento.AllowUserToDeleteRows = False
        Me.dgv_Detalhamento.AllowUserToOrderColumns = True
        Me.dgv_Detalhamento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Detalhamento.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Detalhamento.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM, Me.CD_MATERIAL, Me.DS_MATERIAL, Me.DS_UNIDADE, Me.NR_QUANTIDADE, Me.VL_VENDA, Me.VL_DESCONTO_RATEADO, Me.PR_LUCRO_CALCULADO, Me.PR_DESCONTO, Me.PR_ACRESCIMO, Me.VL_UNITARIO, Me.VL_CUSTO_FINAL, Me.VL_UNITARIO_LIQUIDO, Me.VL_TOTAL, Me.VL_TOTAL_LIQUIDO, Me.VL_MARGEM_CALCULADA, Me.PR_MARGEM_CALCULADA, Me.DS_LOGIN_AUTORIZOU_DESCONTO, Me.BTN_EXCLUIR_PRODUTO, Me.X_PROMOCAO, Me.CD_ID, Me.X_ITEM_CANCELADO})
        Me.dgv_Detalhamento.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Detalhamento.Location = New System.Drawing.Point(0, 372)
        Me.dgv_Detalhamento.MultiSelect = False
        Me.dgv_Detalhamento.Name = "dgv_Detalhamento"
        Me.dgv_Detalhamento.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Detalhamento.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        dataGridViewCellStyle_Detalhamento_Column1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Detalhamento.RowsDefaultCellStyle = dataGridViewCellStyle_Detalhamento_Column1
        Me.dgv_Detalhamento.RowTemplate.Height = 20
        Me.dgv_Detalhamento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Detalhamento.Size = New System.Drawing.Size(1444, 258)
        Me.dgv_Detalhamento.TabIndex = 220
        '
        'CD_ITEM
        '
        Me.CD_ITEM.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM.DataPropertyName = "CD_ITEM"
        dataGridViewCellStyle_Detalhamento_CD_ITEM.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_CD_ITEM
        Me.CD_ITEM.FillWeight = 47.70442!
        Me.CD_ITEM.HeaderText = "Item"
        Me.CD_ITEM.Name = "CD_ITEM"
        Me.CD_ITEM.ReadOnly = True
        Me.CD_ITEM.Width = 40
        '
        'CD_MATERIAL
        '
        Me.CD_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL.DataPropertyName = "CD_MATERIAL"
        dataGridViewCellStyle_Detalhamento_CD_MATERIAL.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_CD_MATERIAL
        Me.CD_MATERIAL.HeaderText = "Cód."
        Me.CD_MATERIAL.Name = "CD_MATERIAL"
        Me.CD_MATERIAL.ReadOnly = True
        Me.CD_MATERIAL.Width = 40
        '
        'DS_MATERIAL
        '
        Me.DS_MATERIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL.DataPropertyName = "DS_MATERIAL"
        dataGridViewCellStyle_Detalhamento_DS_MATERIAL.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle_Detalhamento_DS_MATERIAL.Format = "d"
        dataGridViewCellStyle_Detalhamento_DS_MATERIAL.NullValue = Nothing
        Me.DS_MATERIAL.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_DS_MATERIAL
        Me.DS_MATERIAL.FillWeight = 129.813!
        Me.DS_MATERIAL.HeaderText = "Produto"
        Me.DS_MATERIAL.Name = "DS_MATERIAL"
        Me.DS_MATERIAL.ReadOnly = True
        '
        'DS_UNIDADE
        '
        Me.DS_UNIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UNIDADE.DataPropertyName = "DS_UNIDADE"
        dataGridViewCellStyle_Detalhamento_DS_UNIDADE.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DS_UNIDADE.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_DS_UNIDADE
        Me.DS_UNIDADE.HeaderText = "UN"
        Me.DS_UNIDADE.Name = "DS_UNIDADE"
        Me.DS_UNIDADE.Width = 40
        '
        'NR_QUANTIDADE
        '
        Me.NR_QUANTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE.DataPropertyName = "NR_QUANTIDADE"
        dataGridViewCellStyle_Detalhamento_NR_QUANTIDADE.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle_Detalhamento_NR_QUANTIDADE.Format = "N2"
        dataGridViewCellStyle_Detalhamento_NR_QUANTIDADE.NullValue = Nothing
        Me.NR_QUANTIDADE.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_NR_QUANTIDADE
        Me.NR_QUANTIDADE.FillWeight = 77.7769!
        Me.NR_QUANTIDADE.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE.Name = "NR_QUANTIDADE"
        Me.NR_QUANTIDADE.ReadOnly = True
        '
        'VL_VENDA
        '
        Me.VL_VENDA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_VENDA.DataPropertyName = "VL_VENDA"
        dataGridViewCellStyle_Detalhamento_VL_VENDA.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle_Detalhamento_VL_VENDA.Format = "N2"
        dataGridViewCellStyle_Detalhamento_VL_VENDA.NullValue = "0"
        Me.VL_VENDA.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_VL_VENDA
        Me.VL_VENDA.HeaderText = "Vl. Venda"
        Me.VL_VENDA.Name = "VL_VENDA"
        '
        'VL_DESCONTO_RATEADO
        '
        Me.VL_DESCONTO_RATEADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_DESCONTO_RATEADO.DataPropertyName = "VL_DESCONTO_RATEADO"
        dataGridViewCellStyle_Detalhamento_VL_DESCONTO_RATEADO.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle_Detalhamento_VL_DESCONTO_RATEADO.Format = "N2"
        dataGridViewCellStyle_Detalhamento_VL_DESCONTO_RATEADO.NullValue = "0"
        Me.VL_DESCONTO_RATEADO.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_VL_DESCONTO_RATEADO
        Me.VL_DESCONTO_RATEADO.HeaderText = "Vl. Desc. Rat."
        Me.VL_DESCONTO_RATEADO.Name = "VL_DESCONTO_RATEADO"
        Me.VL_DESCONTO_RATEADO.Width = 90
        '
        'PR_LUCRO_CALCULADO
        '
        Me.PR_LUCRO_CALCULADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_LUCRO_CALCULADO.DataPropertyName = "PR_LUCRO_CALCULADO"
        dataGridViewCellStyle_Detalhamento_PR_LUCRO_CALCULADO.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        dataGridViewCellStyle_Detalhamento_PR_LUCRO_CALCULADO.Format = "N2"
        dataGridViewCellStyle_Detalhamento_PR_LUCRO_CALCULADO.NullValue = "0"
        Me.PR_LUCRO_CALCULADO.DefaultCellStyle = dataGridViewCellStyle_Detalhamento_PR_LUCRO_CALCULADO
        Me.PR_LUCRO_CALCULADO.HeaderText = "Lucro(%)"
        Me.PR_LUCRO_CALCULADO.Name = "PR_LUCRO_CALCULADO"
        Me.PR_LUCRO_CALCULADO.ReadOnly = True
        Me.PR_LUCRO_CALCULADO.Width = 70
    End Sub

End Class
