Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado utilizando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lab_PrTotal_Media_Margem.Location = New System.Drawing.Point(243, 18)
        Me.lab_PrTotal_Media_Margem.Name = "lab_PrTotal_Media_Margem"
        Me.lab_PrTotal_Media_Margem.Size = New System.Drawing.Size(98, 13)
        Me.lab_PrTotal_Media_Margem.TabIndex = 126
        Me.lab_PrTotal_Media_Margem.Text = "Média Margem (%)"
        '
        'ed_VlTotal_Media_Margem
        '
        Me.ed_VlTotal_Media_Margem.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Media_Margem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Media_Margem.Location = New System.Drawing.Point(118, 34)
        Me.ed_VlTotal_Media_Margem.Name = "ed_VlTotal_Media_Margem"
        Me.ed_VlTotal_Media_Margem.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotal_Media_Margem.TabIndex = 124
        Me.ed_VlTotal_Media_Margem.Text = "0,00"
        Me.ed_VlTotal_Media_Margem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ed_VlTotal_Media_Lucro
        '
        Me.ed_VlTotal_Media_Lucro.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Media_Lucro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlTotal_Media_Lucro.Location = New System.Drawing.Point(5, 34)
        Me.ed_VlTotal_Media_Lucro.Name = "ed_VlTotal_Media_Lucro"
        Me.ed_VlTotal_Media_Lucro.Size = New System.Drawing.Size(110, 21)
        Me.ed_VlTotal_Media_Lucro.TabIndex = 123
        Me.ed_VlTotal_Media_Lucro.Text = "0,00"
        Me.ed_VlTotal_Media_Lucro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlTotal_Media_Lucro
        '
        Me.lab_VlTotal_Media_Lucro.AutoSize = True
        Me.lab_VlTotal_Media_Lucro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlTotal_Media_Lucro.Location = New System.Drawing.Point(29, 18)
        Me.lab_VlTotal_Media_Lucro.Name = "lab_VlTotal_Media_Lucro"
        Me.lab_VlTotal_Media_Lucro.Size = New System.Drawing.Size(86, 13)
        Me.lab_VlTotal_Media_Lucro.TabIndex = 127
        Me.lab_VlTotal_Media_Lucro.Text = "Média Lucro (%)"
        '
        'ed_VlTotalNF
        '
        Me.ed_VlTotalNF.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotalNF.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.ed_VlTotalNF.Location = New System.Drawing.Point(447, 74)
        Me.ed_VlTotalNF.Name = "ed_VlTotalNF"
        Me.ed_VlTotalNF.Size = New System.Drawing.Size(133, 33)
        Me.ed_VlTotalNF.TabIndex = 134
        Me.ed_VlTotalNF.Text = "0,00"
        Me.ed_VlTotalNF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label25.Location = New System.Drawing.Point(502, 46)
        Me.Label25.Margin = New System.Windows.Forms.Padding(0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(83, 27)
        Me.Label25.TabIndex = 133
        Me.Label25.Text = "TOTAL"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(64, 62)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 131
        Me.Label13.Text = "TOTAL QTDE."
        '
        'ed_VlTotal_Qtde
        '
        Me.ed_VlTotal_Qtde.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Qtde.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlTotal_Qtde.Location = New System.Drawing.Point(43, 82)
        Me.ed_VlTotal_Qtde.Name = "ed_VlTotal_Qtde"
        Me.ed_VlTotal_Qtde.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlTotal_Qtde.TabIndex = 130
        Me.ed_VlTotal_Qtde.Text = "0,00"
        Me.ed_VlTotal_Qtde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(178, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 16)
        Me.Label12.TabIndex = 122
        Me.Label12.Text = "ICMS SUBST."
        '
        'ed_VlICMS_Subst
        '
        Me.ed_VlICMS_Subst.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlICMS_Subst.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlICMS_Subst.Location = New System.Drawing.Point(156, 35)
        Me.ed_VlICMS_Subst.Name = "ed_VlICMS_Subst"
        Me.ed_VlICMS_Subst.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlICMS_Subst.TabIndex = 121
        Me.ed_VlICMS_Subst.Text = "0,00"
        Me.ed_VlICMS_Subst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(295, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(83, 16)
        Me.Label21.TabIndex = 120
        Me.Label21.Text = "DESC. ITENS"
        '
        'ed_VlTotal_Desconto
        '
        Me.ed_VlTotal_Desconto.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlTotal_Desconto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlTotal_Desconto.Location = New System.Drawing.Point(270, 35)
        Me.ed_VlTotal_Desconto.Name = "ed_VlTotal_Desconto"
        Me.ed_VlTotal_Desconto.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlTotal_Desconto.TabIndex = 119
        Me.ed_VlTotal_Desconto.Text = "0,00"
        Me.ed_VlTotal_Desconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(306, 62)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(71, 16)
        Me.Label20.TabIndex = 118
        Me.Label20.Text = "SERVIÇOS"
        '
        'ed_VlServicos
        '
        Me.ed_VlServicos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlServicos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlServicos.Location = New System.Drawing.Point(270, 82)
        Me.ed_VlServicos.Name = "ed_VlServicos"
        Me.ed_VlServicos.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlServicos.TabIndex = 2
        Me.ed_VlServicos.Text = "0,00"
        Me.ed_VlServicos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(127, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(26, 16)
        Me.Label18.TabIndex = 116
        Me.Label18.Text = "IPI"
        '
        'ed_VlIPI
        '
        Me.ed_VlIPI.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlIPI.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlIPI.Location = New System.Drawing.Point(43, 35)
        Me.ed_VlIPI.Name = "ed_VlIPI"
        Me.ed_VlIPI.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlIPI.TabIndex = 0
        Me.ed_VlIPI.Text = "0,00"
        Me.ed_VlIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(189, 62)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(75, 16)
        Me.Label28.TabIndex = 114
        Me.Label28.Text = "PRODUTOS"
        '
        'ed_VlProdutos
        '
        Me.ed_VlProdutos.BackColor = System.Drawing.SystemColors.Window
        Me.ed_VlProdutos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_VlProdutos.Location = New System.Drawing.Point(156, 82)
        Me.ed_VlProdutos.Name = "ed_VlProdutos"
        Me.ed_VlProdutos.Size = New System.Drawing.Size(110, 23)
        Me.ed_VlProdutos.TabIndex = 1
        Me.ed_VlProdutos.Text = "0,00"
        Me.ed_VlProdutos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(20, 15)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(20, 16)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "IT"
        '
        'ed_NrItens
        '
        Me.ed_NrItens.BackColor = System.Drawing.SystemColors.Window
        Me.ed_NrItens.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ed_NrItens.Location = New System.Drawing.Point(11, 35)
        Me.ed_NrItens.Name = "ed_NrItens"
        Me.ed_NrItens.Size = New System.Drawing.Size(29, 23)
        Me.ed_NrItens.TabIndex = 83
        Me.ed_NrItens.Text = "0"
        Me.ed_NrItens.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Principal
        '
        Me.pnl_Principal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Principal.Controls.Add(Me.pnl_Dados_Direita)
        Me.pnl_Principal.Controls.Add(Me.tab_Principal)
        Me.pnl_Principal.Controls.Add(Me.pnl_Dados_Esquerda)
        Me.pnl_Principal.Controls.Add(Me.stb_Usuarios)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 25)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(1444, 242)
        Me.pnl_Principal.TabIndex = 4
        '
        'pnl_Dados_Direita
        '
        Me.pnl_Dados_Direita.Controls.Add(Me.Panel1)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Tabela_Preco)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Volume_PesoL_PesoB)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_VlFrete_Impostos_Validade)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_VlOutros_VlDesconto_PrDesconto)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Obra)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Indicador_Venda)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Transportador_TipoAutorizacao)
        Me.pnl_Dados_Direita.Controls.Add(Me.pnl_Situacao_Vencimento)
        Me.pnl_Dados_Direita.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Dados_Direita.Location = New System.Drawing.Point(435, 22)
        Me.pnl_Dados_Direita.Name = "pnl_Dados_Direita"
        Me.pnl_Dados_Direita.Size = New System.Drawing.Size(235, 218)
        Me.pnl_Dados_Direita.TabIndex = 286
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.pnl_Obs)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 192)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 26)
        Me.Panel1.TabIndex = 19
        Me.Panel1.Tag = "tag_Informacoes_Diversas"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txt_Atencao)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(515, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(312, 26)
        Me.Panel2.TabIndex = 18
        Me.Panel2.Tag = "pnl_ATT"
        '
        'txt_Atencao
        '
        Me.txt_Atencao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Atencao.Location = New System.Drawing.Point(110, 3)
        Me.txt_Atencao.MaxLength = 100
        Me.txt_Atencao.Name = "txt_Atencao"
        Me.txt_Atencao.Size = New System.Drawing.Size(178, 21)
        Me.txt_Atencao.TabIndex = 267
        Me.txt_Atencao.Tag = "tag_Atencao"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(69, 7)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(34, 13)
        Me.Label26.TabIndex = 268
        Me.Label26.Tag = "tag_Atencao"
        Me.Label26.Text = "ATT.:"
        '
        'pnl_Obs
        '
        Me.pnl_Obs.Controls.Add(Me.txt_OBS)
        Me.pnl_Obs.Controls.Add(Me.Label2)
        Me.pnl_Obs.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Obs.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Obs.Name = "pnl_Obs"
        Me.pnl_Obs.Size = New System.Drawing.Size(515, 26)
        Me.pnl_Obs.TabIndex = 19
        Me.pnl_Obs.Tag = "tag_OBS"
        '
        'txt_OBS
        '
        Me.txt_OBS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_OBS.Location = New System.Drawing.Point(110, 2)
        Me.txt_OBS.MaxLength = 1500
        Me.txt_OBS.Multiline = True
        Me.txt_OBS.Name = "txt_OBS"
        Me.txt_OBS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_OBS.Size = New System.Drawing.Size(368, 21)
        Me.txt_OBS.TabIndex = 66
        Me.txt_OBS.Tag = "tag_OBS"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(23, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 67
        Me.Label2.Tag = "tag_OBS"
        Me.Label2.Text = "OBSERVAÇÕES"
        '
        'pnl_Tabela_Preco
        '
        Me.pnl_Tabela_Preco.Controls.Add(Me.txt_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.lab_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.btn_Tabela_Preco)
        Me.pnl_Tabela_Preco.Controls.Add(Me.lbl_Tabela_Preco_Cabecalho)
        Me.pnl_Tabela_Preco.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tabela_Preco.Location = New System.Drawing.Point(0, 168)
        Me.pnl_Tabela_Preco.Name = "pnl_Tabela_Preco"
        Me.pnl_Tabela_Preco.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Tabela_Preco.TabIndex = 17
        Me.pnl_Tabela_Preco.Tag = "tag_Tabela_Preco_Cabecalho"
        '
        'txt_Tabela_Preco
        '
        Me.txt_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tabela_Preco.Location = New System.Drawing.Point(110, 2)
        Me.txt_Tabela_Preco.Name = "txt_Tabela_Preco"
        Me.txt_Tabela_Preco.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tabela_Preco.TabIndex = 289
        Me.txt_Tabela_Preco.Tag = "tag_Tabela_Preco_Cabecalho"
        Me.txt_Tabela_Preco.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Tabela_Preco
        '
        Me.lab_Tabela_Preco.AutoSize = True
        Me.lab_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Tabela_Preco.Location = New System.Drawing.Point(22, 6)
        Me.lab_Tabela_Preco.Name = "lab_Tabela_Preco"
        Me.lab_Tabela_Preco.Size = New System.Drawing.Size(81, 13)
        Me.lab_Tabela_Preco.TabIndex = 291
        Me.lab_Tabela_Preco.Tag = "tag_Tabela_Preco_Cabecalho"
        Me.lab_Tabela_Preco.Text = "TABELA PREÇO"
        '
        'btn_Tabela_Preco
        '
        Me.btn_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tabela_Preco.Location = New System.Drawing.Point(172, 1)
        Me.btn_Tabela_Preco.Name = "btn_Tabela_Preco"
        Me.btn_Tabela_Preco.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tabela_Preco.TabIndex = 290
        Me.btn_Tabela_Preco.TabStop = False
        Me.btn_Tabela_Preco.Tag = "tag_Tabela_Preco_Cabecalho"
        Me.btn_Tabela_Preco.Text = "..."
        Me.btn_Tabela_Preco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tabela_Preco.UseVisualStyleBackColor = True
        '
        'lbl_Tabela_Preco_Cabecalho
        '
        Me.lbl_Tabela_Preco_Cabecalho.AutoSize = True
        Me.lbl_Tabela_Preco_Cabecalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco_Cabecalho.Location = New System.Drawing.Point(200, 7)
        Me.lbl_Tabela_Preco_Cabecalho.Name = "lbl_Tabela_Preco_Cabecalho"
        Me.lbl_Tabela_Preco_Cabecalho.Size = New System.Drawing.Size(88, 13)
        Me.lbl_Tabela_Preco_Cabecalho.TabIndex = 292
        Me.lbl_Tabela_Preco_Cabecalho.Text = "TABELA PRECO"
        '
        'pnl_Volume_PesoL_PesoB
        '
        Me.pnl_Volume_PesoL_PesoB.Controls.Add(Me.Panel5)
        Me.pnl_Volume_PesoL_PesoB.Controls.Add(Me.Panel4)
        Me.pnl_Volume_PesoL_PesoB.Controls.Add(Me.Panel3)
        Me.pnl_Volume_PesoL_PesoB.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Volume_PesoL_PesoB.Location = New System.Drawing.Point(0, 144)
        Me.pnl_Volume_PesoL_PesoB.Name = "pnl_Volume_PesoL_PesoB"
        Me.pnl_Volume_PesoL_PesoB.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Volume_PesoL_PesoB.TabIndex = 16
        Me.pnl_Volume_PesoL_PesoB.Tag = "tag_nrpeso_bruto"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txt_NrPeso_Bruto)
        Me.Panel5.Controls.Add(Me.Label41)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(460, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(256, 24)
        Me.Panel5.TabIndex = 16
        Me.Panel5.Tag = "tag_nrpeso_bruto"
        '
        'txt_NrPeso_Bruto
        '
        Me.txt_NrPeso_Bruto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Bruto.Location = New System.Drawing.Point(75, 2)
        Me.txt_NrPeso_Bruto.Name = "txt_NrPeso_Bruto"
        Me.txt_NrPeso_Bruto.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Bruto.TabIndex = 307
        Me.txt_NrPeso_Bruto.Tag = "tag_nrpeso_bruto"
        Me.txt_NrPeso_Bruto.Text = "0,00"
        Me.txt_NrPeso_Bruto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(0, 6)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(70, 13)
        Me.Label41.TabIndex = 308
        Me.Label41.Tag = "tag_nrpeso_bruto"
        Me.Label41.Text = "PESO BRUTO"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txt_NrPeso_Liquido)
        Me.Panel4.Controls.Add(Me.Label40)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(204, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(256, 24)
        Me.Panel4.TabIndex = 15
        Me.Panel4.Tag = "tag_nrpeso_liquido"
        '
        'txt_NrPeso_Liquido
        '
        Me.txt_NrPeso_Liquido.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrPeso_Liquido.Location = New System.Drawing.Point(88, 2)
        Me.txt_NrPeso_Liquido.Name = "txt_NrPeso_Liquido"
        Me.txt_NrPeso_Liquido.Size = New System.Drawing.Size(86, 21)
        Me.txt_NrPeso_Liquido.TabIndex = 308
        Me.txt_NrPeso_Liquido.Tag = "tag_nrpeso_liquido"
        Me.txt_NrPeso_Liquido.Text = "0,00"
        Me.txt_NrPeso_Liquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(1, 6)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(79, 13)
        Me.Label40.TabIndex = 309
        Me.Label40.Tag = "tag_nrpeso_liquido"
        Me.Label40.Text = "PESO LIQUIDO"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txt_NrVolumes)
        Me.Panel3.Controls.Add(Me.Label42)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(204, 24)
        Me.Panel3.TabIndex = 12
        Me.Panel3.Tag = "tag_QtdeVolumes"
        '
        'txt_NrVolumes
        '
        Me.txt_NrVolumes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrVolumes.Location = New System.Drawing.Point(110, 2)
        Me.txt_NrVolumes.Name = "txt_NrVolumes"
        Me.txt_NrVolumes.Size = New System.Drawing.Size(84, 21)
        Me.txt_NrVolumes.TabIndex = 36
        Me.txt_NrVolumes.Tag = "tag_QtdeVolumes"
        Me.txt_NrVolumes.Text = "0,00"
        Me.txt_NrVolumes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(20, 6)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(83, 13)
        Me.Label42.TabIndex = 35
        Me.Label42.Tag = "tag_QtdeVolumes"
        Me.Label42.Text = "QTDE VOLUMES"
        '
        'pnl_VlFrete_Impostos_Validade
        '
        Me.pnl_VlFrete_Impostos_Validade.Controls.Add(Me.pnl_Impostos)
        Me.pnl_VlFrete_Impostos_Validade.Controls.Add(Me.pnl_VlOutros)
        Me.pnl_VlFrete_Impostos_Validade.Controls.Add(Me.pnl_VlFrete)
        Me.pnl_VlFrete_Impostos_Validade.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_VlFrete_Impostos_Validade.Location = New System.Drawing.Point(0, 120)
        Me.pnl_VlFrete_Impostos_Validade.Name = "pnl_VlFrete_Impostos_Validade"
        Me.pnl_VlFrete_Impostos_Validade.Size = New System.Drawing.Size(235, 24)
        Me.pnl_VlFrete_Impostos_Validade.TabIndex = 15
        '
        'pnl_Impostos
        '
        Me.pnl_Impostos.Controls.Add(Me.Label8)
        Me.pnl_Impostos.Controls.Add(Me.txt_Impostos)
        Me.pnl_Impostos.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Impostos.Location = New System.Drawing.Point(460, 0)
        Me.pnl_Impostos.Name = "pnl_Impostos"
        Me.pnl_Impostos.Size = New System.Drawing.Size(450, 24)
        Me.pnl_Impostos.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 236
        Me.Label8.Tag = ""
        Me.Label8.Text = "IMPOSTOS"
        '
        'txt_Impostos
        '
        Me.txt_Impostos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Impostos.Location = New System.Drawing.Point(75, 2)
        Me.txt_Impostos.Name = "txt_Impostos"
        Me.txt_Impostos.Size = New System.Drawing.Size(135, 21)
        Me.txt_Impostos.TabIndex = 235
        Me.txt_Impostos.Tag = ""
        '
        'pnl_VlOutros
        '
        Me.pnl_VlOutros.Controls.Add(Me.lab_VlOutros)
        Me.pnl_VlOutros.Controls.Add(Me.txt_VlOutras)
        Me.pnl_VlOutros.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlOutros.Location = New System.Drawing.Point(204, 0)
        Me.pnl_VlOutros.Name = "pnl_VlOutros"
        Me.pnl_VlOutros.Size = New System.Drawing.Size(256, 24)
        Me.pnl_VlOutros.TabIndex = 14
        Me.pnl_VlOutros.Tag = "tag_VlOutros"
        '
        'lab_VlOutros
        '
        Me.lab_VlOutros.AutoSize = True
        Me.lab_VlOutros.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlOutros.Location = New System.Drawing.Point(17, 6)
        Me.lab_VlOutros.Name = "lab_VlOutros"
        Me.lab_VlOutros.Size = New System.Drawing.Size(63, 13)
        Me.lab_VlOutros.TabIndex = 223
        Me.lab_VlOutros.Tag = "tag_VlOutros"
        Me.lab_VlOutros.Text = "VL OUTROS"
        '
        'txt_VlOutras
        '
        Me.txt_VlOutras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlOutras.Location = New System.Drawing.Point(88, 2)
        Me.txt_VlOutras.Name = "txt_VlOutras"
        Me.txt_VlOutras.Size = New System.Drawing.Size(86, 21)
        Me.txt_VlOutras.TabIndex = 222
        Me.txt_VlOutras.Tag = "tag_VlOutros"
        Me.txt_VlOutras.Text = "0,00"
        Me.txt_VlOutras.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_VlFrete
        '
        Me.pnl_VlFrete.Controls.Add(Me.txt_VlFrete)
        Me.pnl_VlFrete.Controls.Add(Me.lab_VlFrete)
        Me.pnl_VlFrete.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlFrete.Location = New System.Drawing.Point(0, 0)
        Me.pnl_VlFrete.Name = "pnl_VlFrete"
        Me.pnl_VlFrete.Size = New System.Drawing.Size(204, 24)
        Me.pnl_VlFrete.TabIndex = 11
        Me.pnl_VlFrete.Tag = "tag_VlFrete"
        '
        'txt_VlFrete
        '
        Me.txt_VlFrete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlFrete.Location = New System.Drawing.Point(110, 2)
        Me.txt_VlFrete.Name = "txt_VlFrete"
        Me.txt_VlFrete.Size = New System.Drawing.Size(84, 21)
        Me.txt_VlFrete.TabIndex = 30
        Me.txt_VlFrete.Tag = "tag_VlFrete"
        Me.txt_VlFrete.Text = "0,00"
        Me.txt_VlFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlFrete
        '
        Me.lab_VlFrete.AutoSize = True
        Me.lab_VlFrete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlFrete.Location = New System.Drawing.Point(29, 6)
        Me.lab_VlFrete.Name = "lab_VlFrete"
        Me.lab_VlFrete.Size = New System.Drawing.Size(74, 13)
        Me.lab_VlFrete.TabIndex = 29
        Me.lab_VlFrete.Tag = "tag_VlFrete"
        Me.lab_VlFrete.Text = "VALOR FRETE"
        '
        'pnl_VlOutros_VlDesconto_PrDesconto
        '
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Controls.Add(Me.pnl_Validade)
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Controls.Add(Me.pnl_PrDesconto)
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Controls.Add(Me.pnl_VlDesconto)
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Location = New System.Drawing.Point(0, 96)
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Name = "pnl_VlOutros_VlDesconto_PrDesconto"
        Me.pnl_VlOutros_VlDesconto_PrDesconto.Size = New System.Drawing.Size(235, 24)
        Me.pnl_VlOutros_VlDesconto_PrDesconto.TabIndex = 14
        '
        'pnl_Validade
        '
        Me.pnl_Validade.Controls.Add(Me.txt_Validade)
        Me.pnl_Validade.Controls.Add(Me.Label11)
        Me.pnl_Validade.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Validade.Location = New System.Drawing.Point(460, 0)
        Me.pnl_Validade.Name = "pnl_Validade"
        Me.pnl_Validade.Size = New System.Drawing.Size(233, 24)
        Me.pnl_Validade.TabIndex = 14
        '
        'txt_Validade
        '
        Me.txt_Validade.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Validade.Location = New System.Drawing.Point(74, 2)
        Me.txt_Validade.Name = "txt_Validade"
        Me.txt_Validade.Size = New System.Drawing.Size(135, 21)
        Me.txt_Validade.TabIndex = 32
        Me.txt_Validade.Tag = ""
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Tag = ""
        Me.Label11.Text = "VALIDADE"
        '
        'pnl_PrDesconto
        '
        Me.pnl_PrDesconto.Controls.Add(Me.lbl_PrDesconto_Cascata)
        Me.pnl_PrDesconto.Controls.Add(Me.lab_PrDesconto_Cabecalho)
        Me.pnl_PrDesconto.Controls.Add(Me.txt_PrDesconto)
        Me.pnl_PrDesconto.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_PrDesconto.Location = New System.Drawing.Point(204, 0)
        Me.pnl_PrDesconto.Name = "pnl_PrDesconto"
        Me.pnl_PrDesconto.Size = New System.Drawing.Size(256, 24)
        Me.pnl_PrDesconto.TabIndex = 13
        Me.pnl_PrDesconto.Tag = "tag_PrDesconto_Cabecalho"
        '
        'lbl_PrDesconto_Cascata
        '
        Me.lbl_PrDesconto_Cascata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_PrDesconto_Cascata.Location = New System.Drawing.Point(179, 6)
        Me.lbl_PrDesconto_Cascata.Name = "lbl_PrDesconto_Cascata"
        Me.lbl_PrDesconto_Cascata.Size = New System.Drawing.Size(76, 13)
        Me.lbl_PrDesconto_Cascata.TabIndex = 278
        Me.lbl_PrDesconto_Cascata.Text = "0,00"
        '
        'lab_PrDesconto_Cabecalho
        '
        Me.lab_PrDesconto_Cabecalho.AutoSize = True
        Me.lab_PrDesconto_Cabecalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_PrDesconto_Cabecalho.Location = New System.Drawing.Point(4, 6)
        Me.lab_PrDesconto_Cabecalho.Name = "lab_PrDesconto_Cabecalho"
        Me.lab_PrDesconto_Cabecalho.Size = New System.Drawing.Size(76, 13)
        Me.lab_PrDesconto_Cabecalho.TabIndex = 277
        Me.lab_PrDesconto_Cabecalho.Tag = "tag_PrDesconto_Cabecalho"
        Me.lab_PrDesconto_Cabecalho.Text = "% DESCONTO"
        '
        'txt_PrDesconto
        '
        Me.txt_PrDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto.Location = New System.Drawing.Point(88, 2)
        Me.txt_PrDesconto.Name = "txt_PrDesconto"
        Me.txt_PrDesconto.Size = New System.Drawing.Size(86, 21)
        Me.txt_PrDesconto.TabIndex = 276
        Me.txt_PrDesconto.Tag = "tag_PrDesconto_Cabecalho"
        Me.txt_PrDesconto.Text = "0,00"
        Me.txt_PrDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnl_VlDesconto
        '
        Me.pnl_VlDesconto.Controls.Add(Me.txt_VlDesconto)
        Me.pnl_VlDesconto.Controls.Add(Me.lab_VlDesconto_Cabecalho)
        Me.pnl_VlDesconto.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_VlDesconto.Location = New System.Drawing.Point(0, 0)
        Me.pnl_VlDesconto.Name = "pnl_VlDesconto"
        Me.pnl_VlDesconto.Size = New System.Drawing.Size(204, 24)
        Me.pnl_VlDesconto.TabIndex = 12
        Me.pnl_VlDesconto.Tag = "tag_VlDesconto_Cabecalho"
        '
        'txt_VlDesconto
        '
        Me.txt_VlDesconto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VlDesconto.Location = New System.Drawing.Point(110, 2)
        Me.txt_VlDesconto.Name = "txt_VlDesconto"
        Me.txt_VlDesconto.Size = New System.Drawing.Size(84, 21)
        Me.txt_VlDesconto.TabIndex = 27
        Me.txt_VlDesconto.Tag = "tag_VlDesconto_Cabecalho"
        Me.txt_VlDesconto.Text = "0,00"
        Me.txt_VlDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_VlDesconto_Cabecalho
        '
        Me.lab_VlDesconto_Cabecalho.AutoSize = True
        Me.lab_VlDesconto_Cabecalho.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_VlDesconto_Cabecalho.Location = New System.Drawing.Point(23, 6)
        Me.lab_VlDesconto_Cabecalho.Name = "lab_VlDesconto_Cabecalho"
        Me.lab_VlDesconto_Cabecalho.Size = New System.Drawing.Size(80, 13)
        Me.lab_VlDesconto_Cabecalho.TabIndex = 28
        Me.lab_VlDesconto_Cabecalho.Tag = "tag_VlDesconto_Cabecalho"
        Me.lab_VlDesconto_Cabecalho.Text = "VL. DESCONTO"
        '
        'pnl_Obra
        '
        Me.pnl_Obra.Controls.Add(Me.Label30)
        Me.pnl_Obra.Controls.Add(Me.lbl_Obra)
        Me.pnl_Obra.Controls.Add(Me.txt_Obra)
        Me.pnl_Obra.Controls.Add(Me.btn_Obra)
        Me.pnl_Obra.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Obra.Location = New System.Drawing.Point(0, 72)
        Me.pnl_Obra.Name = "pnl_Obra"
        Me.pnl_Obra.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Obra.TabIndex = 13
        Me.pnl_Obra.Tag = "tag_Obra"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(68, 6)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(35, 13)
        Me.Label30.TabIndex = 298
        Me.Label30.Tag = "tag_Obra"
        Me.Label30.Text = "OBRA"
        '
        'lbl_Obra
        '
        Me.lbl_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Obra.Location = New System.Drawing.Point(200, 6)
        Me.lbl_Obra.Name = "lbl_Obra"
        Me.lbl_Obra.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Obra.TabIndex = 296
        Me.lbl_Obra.Text = "OBRA"
        '
        'txt_Obra
        '
        Me.txt_Obra.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Obra.Location = New System.Drawing.Point(110, 2)
        Me.txt_Obra.Name = "txt_Obra"
        Me.txt_Obra.Size = New System.Drawing.Size(60, 21)
        Me.txt_Obra.TabIndex = 294
        Me.txt_Obra.Tag = "tag_Obra"
        Me.txt_Obra.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Obra
        '
        Me.btn_Obra.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Obra.Location = New System.Drawing.Point(172, 1)
        Me.btn_Obra.Name = "btn_Obra"
        Me.btn_Obra.Size = New System.Drawing.Size(25, 23)
        Me.btn_Obra.TabIndex = 295
        Me.btn_Obra.TabStop = False
        Me.btn_Obra.Tag = "tag_Obra"
        Me.btn_Obra.Text = "..."
        Me.btn_Obra.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Obra.UseVisualStyleBackColor = True
        '
        'pnl_Indicador_Venda
        '
        Me.pnl_Indicador_Venda.Controls.Add(Me.Label31)
        Me.pnl_Indicador_Venda.Controls.Add(Me.lbl_Vendedor_Indicador_Venda)
        Me.pnl_Indicador_Venda.Controls.Add(Me.btn_Indicador_Venda)
        Me.pnl_Indicador_Venda.Controls.Add(Me.txt_Vendedor_Indicador_Venda)
        Me.pnl_Indicador_Venda.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Indicador_Venda.Location = New System.Drawing.Point(0, 48)
        Me.pnl_Indicador_Venda.Name = "pnl_Indicador_Venda"
        Me.pnl_Indicador_Venda.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Indicador_Venda.TabIndex = 12
        Me.pnl_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(2, 6)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(101, 13)
        Me.Label31.TabIndex = 300
        Me.Label31.Tag = "tag_Vendedor_Indicador_Venda"
        Me.Label31.Text = "INDICADOR VENDA"
        '
        'lbl_Vendedor_Indicador_Venda
        '
        Me.lbl_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(200, 6)
        Me.lbl_Vendedor_Indicador_Venda.Name = "lbl_Vendedor_Indicador_Venda"
        Me.lbl_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Vendedor_Indicador_Venda.TabIndex = 298
        Me.lbl_Vendedor_Indicador_Venda.Text = "VENDEDOR INDICADOR VENDA"
        '
        'btn_Indicador_Venda
        '
        Me.btn_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Indicador_Venda.Location = New System.Drawing.Point(172, 1)
        Me.btn_Indicador_Venda.Name = "btn_Indicador_Venda"
        Me.btn_Indicador_Venda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Indicador_Venda.TabIndex = 297
        Me.btn_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.btn_Indicador_Venda.Text = "..."
        Me.btn_Indicador_Venda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Indicador_Venda.UseVisualStyleBackColor = True
        '
        'txt_Vendedor_Indicador_Venda
        '
        Me.txt_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(110, 2)
        Me.txt_Vendedor_Indicador_Venda.Name = "txt_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor_Indicador_Venda.TabIndex = 296
        Me.txt_Vendedor_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Transportador_TipoAutorizacao
        '
        Me.pnl_Transportador_TipoAutorizacao.Controls.Add(Me.pnl_TipoAutorizacao)
        Me.pnl_Transportador_TipoAutorizacao.Controls.Add(Me.pnl_Transportador)
        Me.pnl_Transportador_TipoAutorizacao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Transportador_TipoAutorizacao.Location = New System.Drawing.Point(0, 24)
        Me.pnl_Transportador_TipoAutorizacao.Name = "pnl_Transportador_TipoAutorizacao"
        Me.pnl_Transportador_TipoAutorizacao.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Transportador_TipoAutorizacao.TabIndex = 11
        '
        'pnl_TipoAutorizacao
        '
        Me.pnl_TipoAutorizacao.Controls.Add(Me.lbl_Tipo_Autorizacao)
        Me.pnl_TipoAutorizacao.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_TipoAutorizacao.Location = New System.Drawing.Point(425, 0)
        Me.pnl_TipoAutorizacao.Name = "pnl_TipoAutorizacao"
        Me.pnl_TipoAutorizacao.Size = New System.Drawing.Size(0, 24)
        Me.pnl_TipoAutorizacao.TabIndex = 14
        '
        'lbl_Tipo_Autorizacao
        '
        Me.lbl_Tipo_Autorizacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Autorizacao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Tipo_Autorizacao.Location = New System.Drawing.Point(41, 6)
        Me.lbl_Tipo_Autorizacao.Name = "lbl_Tipo_Autorizacao"
        Me.lbl_Tipo_Autorizacao.Size = New System.Drawing.Size(194, 13)
        Me.lbl_Tipo_Autorizacao.TabIndex = 269
        Me.lbl_Tipo_Autorizacao.Text = "TIPO DE AUTORIZACAO"
        Me.lbl_Tipo_Autorizacao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Transportador
        '
        Me.pnl_Transportador.Controls.Add(Me.Label32)
        Me.pnl_Transportador.Controls.Add(Me.lbl_Transportador)
        Me.pnl_Transportador.Controls.Add(Me.txt_Transportador)
        Me.pnl_Transportador.Controls.Add(Me.btn_Transportador)
        Me.pnl_Transportador.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Transportador.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Transportador.Name = "pnl_Transportador"
        Me.pnl_Transportador.Size = New System.Drawing.Size(425, 24)
        Me.pnl_Transportador.TabIndex = 13
        Me.pnl_Transportador.Tag = "tag_Transportador"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(7, 6)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(96, 13)
        Me.Label32.TabIndex = 301
        Me.Label32.Tag = "tag_Transportador"
        Me.Label32.Text = "TRANSPORTADOR"
        '
        'lbl_Transportador
        '
        Me.lbl_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Transportador.Location = New System.Drawing.Point(200, 6)
        Me.lbl_Transportador.Name = "lbl_Transportador"
        Me.lbl_Transportador.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Transportador.TabIndex = 297
        Me.lbl_Transportador.Text = "TRANSPORTADOR"
        '
        'txt_Transportador
        '
        Me.txt_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transportador.Location = New System.Drawing.Point(110, 2)
        Me.txt_Transportador.Name = "txt_Transportador"
        Me.txt_Transportador.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transportador.TabIndex = 295
        Me.txt_Transportador.Tag = "tag_Transportador"
        Me.txt_Transportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Transportador
        '
        Me.btn_Transportador.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transportador.Location = New System.Drawing.Point(172, 1)
        Me.btn_Transportador.Name = "btn_Transportador"
        Me.btn_Transportador.Size = New System.Drawing.Size(25, 23)
        Me.btn_Transportador.TabIndex = 296
        Me.btn_Transportador.TabStop = False
        Me.btn_Transportador.Tag = "tag_Transportador"
        Me.btn_Transportador.Text = "..."
        Me.btn_Transportador.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transportador.UseVisualStyleBackColor = True
        '
        'pnl_Situacao_Vencimento
        '
        Me.pnl_Situacao_Vencimento.Controls.Add(Me.pnl_Vencimento)
        Me.pnl_Situacao_Vencimento.Controls.Add(Me.pnl_Situacao)
        Me.pnl_Situacao_Vencimento.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Situacao_Vencimento.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Situacao_Vencimento.Name = "pnl_Situacao_Vencimento"
        Me.pnl_Situacao_Vencimento.Size = New System.Drawing.Size(235, 24)
        Me.pnl_Situacao_Vencimento.TabIndex = 10
        '
        'pnl_Vencimento
        '
        Me.pnl_Vencimento.Controls.Add(Me.lbl_Pessoa_Compradora)
        Me.pnl_Vencimento.Controls.Add(Me.txt_DtVencimento)
        Me.pnl_Vencimento.Controls.Add(Me.lab_Vencimento)
        Me.pnl_Vencimento.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Vencimento.Location = New System.Drawing.Point(312, 0)
        Me.pnl_Vencimento.Name = "pnl_Vencimento"
        Me.pnl_Vencimento.Size = New System.Drawing.Size(425, 24)
        Me.pnl_Vencimento.TabIndex = 12
        Me.pnl_Vencimento.Tag = "tag_DtVencimento"
        '
        'lbl_Pessoa_Compradora
        '
        Me.lbl_Pessoa_Compradora.AutoSize = True
        Me.lbl_Pessoa_Compradora.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbl_Pessoa_Compradora.ForeColor = System.Drawing.Color.Black
        Me.lbl_Pessoa_Compradora.Location = New System.Drawing.Point(187, 6)
        Me.lbl_Pessoa_Compradora.Name = "lbl_Pessoa_Compradora"
        Me.lbl_Pessoa_Compradora.Size = New System.Drawing.Size(133, 13)
        Me.lbl_Pessoa_Compradora.TabIndex = 277
        Me.lbl_Pessoa_Compradora.Text = "PESSOA COMPRADORA"
        Me.lbl_Pessoa_Compradora.Visible = False
        '
        'txt_DtVencimento
        '
        Me.txt_DtVencimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtVencimento.Location = New System.Drawing.Point(96, 2)
        Me.txt_DtVencimento.Name = "txt_DtVencimento"
        Me.txt_DtVencimento.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtVencimento.TabIndex = 275
        Me.txt_DtVencimento.Tag = "tag_DtVencimento"
        Me.txt_DtVencimento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Vencimento
        '
        Me.lab_Vencimento.AutoSize = True
        Me.lab_Vencimento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Vencimento.Location = New System.Drawing.Point(9, 6)
        Me.lab_Vencimento.Name = "lab_Vencimento"
        Me.lab_Vencimento.Size = New System.Drawing.Size(72, 13)
        Me.lab_Vencimento.TabIndex = 276
        Me.lab_Vencimento.Tag = "tag_DtVencimento"
        Me.lab_Vencimento.Text = "VENCIMENTO"
        '
        'pnl_Situacao
        '
        Me.pnl_Situacao.Controls.Add(Me.txt_Status_Situacao)
        Me.pnl_Situacao.Controls.Add(Me.lab_Status_Situacao)
        Me.pnl_Situacao.Controls.Add(Me.lbl_Status_Situacao)
        Me.pnl_Situacao.Controls.Add(Me.btn_Status_Situacao)
        Me.pnl_Situacao.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Situacao.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Situacao.Name = "pnl_Situacao"
        Me.pnl_Situacao.Size = New System.Drawing.Size(312, 24)
        Me.pnl_Situacao.TabIndex = 11
        Me.pnl_Situacao.Tag = "tag_Situacao"
        '
        'txt_Status_Situacao
        '
        Me.txt_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Status_Situacao.Location = New System.Drawing.Point(110, 2)
        Me.txt_Status_Situacao.MaxLength = 9
        Me.txt_Status_Situacao.Name = "txt_Status_Situacao"
        Me.txt_Status_Situacao.Size = New System.Drawing.Size(60, 21)
        Me.txt_Status_Situacao.TabIndex = 254
        Me.txt_Status_Situacao.Tag = "tag_Situacao"
        Me.txt_Status_Situacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lab_Status_Situacao
        '
        Me.lab_Status_Situacao.AutoSize = True
        Me.lab_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Status_Situacao.Location = New System.Drawing.Point(44, 6)
        Me.lab_Status_Situacao.Name = "lab_Status_Situacao"
        Me.lab_Status_Situacao.Size = New System.Drawing.Size(59, 13)
        Me.lab_Status_Situacao.TabIndex = 257
        Me.lab_Status_Situacao.Tag = "tag_Situacao"
        Me.lab_Status_Situacao.Text = "SITUAÇÃO"
        '
        'lbl_Status_Situacao
        '
        Me.lbl_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status_Situacao.Location = New System.Drawing.Point(200, 6)
        Me.lbl_Status_Situacao.Name = "lbl_Status_Situacao"
        Me.lbl_Status_Situacao.Size = New System.Drawing.Size(105, 13)
        Me.lbl_Status_Situacao.TabIndex = 256
        Me.lbl_Status_Situacao.Tag = "tag_Situacao"
        Me.lbl_Status_Situacao.Text = "SITUACAO"
        '
        'btn_Status_Situacao
        '
        Me.btn_Status_Situacao.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Status_Situacao.Location = New System.Drawing.Point(172, 1)
        Me.btn_Status_Situacao.Name = "btn_Status_Situacao"
        Me.btn_Status_Situacao.Size = New System.Drawing.Size(25, 23)
        Me.btn_Status_Situacao.TabIndex = 255
        Me.btn_Status_Situacao.TabStop = False
        Me.btn_Status_Situacao.Tag = "tag_Situacao"
        Me.btn_Status_Situacao.Text = "..."
        Me.btn_Status_Situacao.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Status_Situacao.UseVisualStyleBackColor = True
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_UltimosPedidos)
        Me.tab_Principal.Controls.Add(Me.tb_ContasReceber)
        Me.tab_Principal.Controls.Add(Me.tab_Credito)
        Me.tab_Principal.Controls.Add(Me.tab_Observacoes)
        Me.tab_Principal.Controls.Add(Me.tab_Pedidos_Cliente)
        Me.tab_Principal.Controls.Add(Me.tab_Ultimas_NF)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Right
        Me.tab_Principal.Location = New System.Drawing.Point(670, 22)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(772, 218)
        Me.tab_Principal.TabIndex = 285
        '
        'tab_UltimosPedidos
        '
        Me.tab_UltimosPedidos.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tab_UltimosPedidos.Controls.Add(Me.dgv_Ultimos_Orcamentos)
        Me.tab_UltimosPedidos.Location = New System.Drawing.Point(4, 22)
        Me.tab_UltimosPedidos.Name = "tab_UltimosPedidos"
        Me.tab_UltimosPedidos.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_UltimosPedidos.Size = New System.Drawing.Size(764, 192)
        Me.tab_UltimosPedidos.TabIndex = 0
        Me.tab_UltimosPedidos.Text = "Últimos Orçamentos"
        '
        'dgv_Ultimos_Orcamentos
        '
        Me.dgv_Ultimos_Orcamentos.AllowUserToAddRows = False
        Me.dgv_Ultimos_Orcamentos.AllowUserToDeleteRows = False
        Me.dgv_Ultimos_Orcamentos.AllowUserToOrderColumns = True
        Me.dgv_Ultimos_Orcamentos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Ultimos_Orcamentos.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Ultimos_Orcamentos.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Ultimos_Orcamentos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS, Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS, Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS, Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS})
        Me.dgv_Ultimos_Orcamentos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Ultimos_Orcamentos.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Ultimos_Orcamentos.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Ultimos_Orcamentos.Name = "dgv_Ultimos_Orcamentos"
        Me.dgv_Ultimos_Orcamentos.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Ultimos_Orcamentos.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Ultimos_Orcamentos.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.dgv_Ultimos_Orcamentos.RowTemplate.Height = 16
        Me.dgv_Ultimos_Orcamentos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Ultimos_Orcamentos.Size = New System.Drawing.Size(758, 186)
        Me.dgv_Ultimos_Orcamentos.TabIndex = 226
        '
        'DS_MATERIAL_ULTIMOS_ORCAMENTOS
        '
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle10
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.HeaderText = "Produto"
        Me.DS_MATERIAL_ULTIMOS_ORCAMENTOS.Name = "DS_MATERIAL_ULTIMOS_ORCAMENTOS"
        '
        'DT_EMISSAO_ULTIMOS_ORCAMENTOS
        '
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.Format = "d"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle11
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.FillWeight = 129.813!
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.HeaderText = "Dt. Venda"
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.Name = "DT_EMISSAO_ULTIMOS_ORCAMENTOS"
        Me.DT_EMISSAO_ULTIMOS_ORCAMENTOS.Width = 70
        '
        'NR_QUANTIDADE_ULTIMOS_ORCAMENTOS
        '
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N2"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle12
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.Name = "NR_QUANTIDADE_ULTIMOS_ORCAMENTOS"
        Me.NR_QUANTIDADE_ULTIMOS_ORCAMENTOS.Width = 75
    End Sub
End Class
