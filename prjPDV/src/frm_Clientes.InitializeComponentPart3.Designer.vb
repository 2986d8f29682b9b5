Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(109, 24)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(47, 13)
        Me.Label32.TabIndex = 95
        Me.Label32.Tag = "tag_Conjuge"
        Me.Label32.Text = "Conjuge"
        '
        'txt_Conjuge
        '
        Me.txt_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Conjuge.Location = New System.Drawing.Point(172, 20)
        Me.txt_Conjuge.MaxLength = 100
        Me.txt_Conjuge.Name = "txt_Conjuge"
        Me.txt_Conjuge.Size = New System.Drawing.Size(335, 21)
        Me.txt_Conjuge.TabIndex = 0
        Me.txt_Conjuge.Tag = "tag_Conjuge"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(57, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(108, 13)
        Me.Label11.TabIndex = 105
        Me.Label11.Tag = "tag_IE_Subs_Tributario"
        Me.Label11.Text = "I.E. Subst. Tributário"
        '
        'txt_IE_Subs_Tributario
        '
        Me.txt_IE_Subs_Tributario.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_IE_Subs_Tributario.Location = New System.Drawing.Point(181, 3)
        Me.txt_IE_Subs_Tributario.MaxLength = 20
        Me.txt_IE_Subs_Tributario.Name = "txt_IE_Subs_Tributario"
        Me.txt_IE_Subs_Tributario.Size = New System.Drawing.Size(85, 21)
        Me.txt_IE_Subs_Tributario.TabIndex = 24
        Me.txt_IE_Subs_Tributario.Tag = "tag_IE_Subs_Tributario"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(118, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(47, 13)
        Me.Label19.TabIndex = 107
        Me.Label19.Tag = "tag_Suframa"
        Me.Label19.Text = "Suframa"
        '
        'txt_Suframa
        '
        Me.txt_Suframa.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Suframa.Location = New System.Drawing.Point(181, 3)
        Me.txt_Suframa.MaxLength = 20
        Me.txt_Suframa.Name = "txt_Suframa"
        Me.txt_Suframa.Size = New System.Drawing.Size(85, 21)
        Me.txt_Suframa.TabIndex = 27
        Me.txt_Suframa.Tag = "tag_Suframa"
        '
        'gb_DadosPadrao
        '
        Me.gb_DadosPadrao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_DadosPadrao.Controls.Add(Me.Label145)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrComissaoVendedor)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Vendedor_Indicador_Venda)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Indicador_Venda)
        Me.gb_DadosPadrao.Controls.Add(Me.Label139)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Vendedor_Indicador_Venda)
        Me.gb_DadosPadrao.Controls.Add(Me.Label138)
        Me.gb_DadosPadrao.Controls.Add(Me.cmb_Permite_Gerar_Remessa_Boleto)
        Me.gb_DadosPadrao.Controls.Add(Me.Label134)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrCota_Capital_Funrural)
        Me.gb_DadosPadrao.Controls.Add(Me.Label126)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrDesconto_Financeiro)
        Me.gb_DadosPadrao.Controls.Add(Me.Label123)
        Me.gb_DadosPadrao.Controls.Add(Me.cmb_Exibir_Historico_Movimentacao)
        Me.gb_DadosPadrao.Controls.Add(Me.Label122)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_NrDias_Desconto_Boleto)
        Me.gb_DadosPadrao.Controls.Add(Me.Label121)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrDesconto_Boleto)
        Me.gb_DadosPadrao.Controls.Add(Me.lab_NrProtesto)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_NrProtesto)
        Me.gb_DadosPadrao.Controls.Add(Me.Label9)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrJuros)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_PrMulta)
        Me.gb_DadosPadrao.Controls.Add(Me.Label80)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Moeda)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Moeda)
        Me.gb_DadosPadrao.Controls.Add(Me.Label60)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Moeda)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Frete)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Frete)
        Me.gb_DadosPadrao.Controls.Add(Me.Label46)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Frete)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Transportador)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Transportador)
        Me.gb_DadosPadrao.Controls.Add(Me.Label41)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Transportador)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Tabela_Preco)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Tabela_Preco)
        Me.gb_DadosPadrao.Controls.Add(Me.Label48)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Tabela_Preco)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Forma_Pagamento)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Forma_Pagamento)
        Me.gb_DadosPadrao.Controls.Add(Me.Label40)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Forma_Pagamento)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Carteira)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Carteira)
        Me.gb_DadosPadrao.Controls.Add(Me.Label42)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Carteira)
        Me.gb_DadosPadrao.Controls.Add(Me.lbl_Vendedor)
        Me.gb_DadosPadrao.Controls.Add(Me.btn_Vendedor)
        Me.gb_DadosPadrao.Controls.Add(Me.Label44)
        Me.gb_DadosPadrao.Controls.Add(Me.txt_Vendedor)
        Me.gb_DadosPadrao.Location = New System.Drawing.Point(8, 6)
        Me.gb_DadosPadrao.Name = "gb_DadosPadrao"
        Me.gb_DadosPadrao.Size = New System.Drawing.Size(1204, 450)
        Me.gb_DadosPadrao.TabIndex = 65
        Me.gb_DadosPadrao.TabStop = False
        Me.gb_DadosPadrao.Tag = "tag_Dados_Padroes"
        Me.gb_DadosPadrao.Text = " Dados Padrões "
        '
        'Label145
        '
        Me.Label145.AutoSize = True
        Me.Label145.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label145.Location = New System.Drawing.Point(42, 331)
        Me.Label145.Name = "Label145"
        Me.Label145.Size = New System.Drawing.Size(115, 13)
        Me.Label145.TabIndex = 275
        Me.Label145.Tag = "tag_PrComissaoVendedor"
        Me.Label145.Text = "% Comissão Vendedor"
        '
        'txt_PrComissaoVendedor
        '
        Me.txt_PrComissaoVendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrComissaoVendedor.Location = New System.Drawing.Point(173, 327)
        Me.txt_PrComissaoVendedor.Name = "txt_PrComissaoVendedor"
        Me.txt_PrComissaoVendedor.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrComissaoVendedor.TabIndex = 23
        Me.txt_PrComissaoVendedor.Tag = "tag_PrComissaoVendedor"
        Me.txt_PrComissaoVendedor.Text = "0,00"
        Me.txt_PrComissaoVendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl_Vendedor_Indicador_Venda
        '
        Me.lbl_Vendedor_Indicador_Venda.AutoSize = True
        Me.lbl_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(260, 44)
        Me.lbl_Vendedor_Indicador_Venda.Name = "lbl_Vendedor_Indicador_Venda"
        Me.lbl_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(171, 13)
        Me.lbl_Vendedor_Indicador_Venda.TabIndex = 273
        Me.lbl_Vendedor_Indicador_Venda.Text = "VENDEDOR INDICADOR VENDA"
        '
        'btn_Indicador_Venda
        '
        Me.btn_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Indicador_Venda.Location = New System.Drawing.Point(233, 39)
        Me.btn_Indicador_Venda.Name = "btn_Indicador_Venda"
        Me.btn_Indicador_Venda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Indicador_Venda.TabIndex = 3
        Me.btn_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.btn_Indicador_Venda.Text = "..."
        Me.btn_Indicador_Venda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Indicador_Venda.UseVisualStyleBackColor = True
        '
        'Label139
        '
        Me.Label139.AutoSize = True
        Me.Label139.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label139.Location = New System.Drawing.Point(56, 44)
        Me.Label139.Name = "Label139"
        Me.Label139.Size = New System.Drawing.Size(101, 13)
        Me.Label139.TabIndex = 272
        Me.Label139.Tag = "tag_Vendedor_Indicador_Venda"
        Me.Label139.Text = "Vendedor Indicador"
        '
        'txt_Vendedor_Indicador_Venda
        '
        Me.txt_Vendedor_Indicador_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor_Indicador_Venda.Location = New System.Drawing.Point(173, 40)
        Me.txt_Vendedor_Indicador_Venda.Name = "txt_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor_Indicador_Venda.TabIndex = 2
        Me.txt_Vendedor_Indicador_Venda.Tag = "tag_Vendedor_Indicador_Venda"
        Me.txt_Vendedor_Indicador_Venda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label138
        '
        Me.Label138.AutoSize = True
        Me.Label138.Location = New System.Drawing.Point(43, 425)
        Me.Label138.Name = "Label138"
        Me.Label138.Size = New System.Drawing.Size(114, 13)
        Me.Label138.TabIndex = 249
        Me.Label138.Tag = "tag_Permite_Gerar_Remessa_Boleto"
        Me.Label138.Text = "Gera Remessa Boletos"
        '
        'cmb_Permite_Gerar_Remessa_Boleto
        '
        Me.cmb_Permite_Gerar_Remessa_Boleto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Permite_Gerar_Remessa_Boleto.FormattingEnabled = True
        Me.cmb_Permite_Gerar_Remessa_Boleto.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Permite_Gerar_Remessa_Boleto.Location = New System.Drawing.Point(173, 421)
        Me.cmb_Permite_Gerar_Remessa_Boleto.Name = "cmb_Permite_Gerar_Remessa_Boleto"
        Me.cmb_Permite_Gerar_Remessa_Boleto.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Permite_Gerar_Remessa_Boleto.TabIndex = 27
        Me.cmb_Permite_Gerar_Remessa_Boleto.Tag = "tag_Permite_Gerar_Remessa_Boleto"
        '
        'Label134
        '
        Me.Label134.AutoSize = True
        Me.Label134.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label134.Location = New System.Drawing.Point(34, 307)
        Me.Label134.Name = "Label134"
        Me.Label134.Size = New System.Drawing.Size(123, 13)
        Me.Label134.TabIndex = 247
        Me.Label134.Tag = "tag_PrCota_Capital_Funrural"
        Me.Label134.Text = "% Cota Capital Funrural"
        '
        'txt_PrCota_Capital_Funrural
        '
        Me.txt_PrCota_Capital_Funrural.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrCota_Capital_Funrural.Location = New System.Drawing.Point(173, 303)
        Me.txt_PrCota_Capital_Funrural.Name = "txt_PrCota_Capital_Funrural"
        Me.txt_PrCota_Capital_Funrural.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrCota_Capital_Funrural.TabIndex = 22
        Me.txt_PrCota_Capital_Funrural.Tag = "tag_PrCota_Capital_Funrural"
        Me.txt_PrCota_Capital_Funrural.Text = "0,00"
        Me.txt_PrCota_Capital_Funrural.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label126
        '
        Me.Label126.AutoSize = True
        Me.Label126.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label126.Location = New System.Drawing.Point(23, 283)
        Me.Label126.Name = "Label126"
        Me.Label126.Size = New System.Drawing.Size(134, 13)
        Me.Label126.TabIndex = 245
        Me.Label126.Tag = "tag_PrDesconto_Financeiro"
        Me.Label126.Text = "% Desconto Financeiro NF"
        '
        'txt_PrDesconto_Financeiro
        '
        Me.txt_PrDesconto_Financeiro.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto_Financeiro.Location = New System.Drawing.Point(173, 279)
        Me.txt_PrDesconto_Financeiro.Name = "txt_PrDesconto_Financeiro"
        Me.txt_PrDesconto_Financeiro.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrDesconto_Financeiro.TabIndex = 21
        Me.txt_PrDesconto_Financeiro.Tag = "tag_PrDesconto_Financeiro"
        Me.txt_PrDesconto_Financeiro.Text = "0,00"
        Me.txt_PrDesconto_Financeiro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label123
        '
        Me.Label123.AutoSize = True
        Me.Label123.Location = New System.Drawing.Point(8, 401)
        Me.Label123.Name = "Label123"
        Me.Label123.Size = New System.Drawing.Size(149, 13)
        Me.Label123.TabIndex = 243
        Me.Label123.Tag = "tag_Exibir_Historico_Movimentacao"
        Me.Label123.Text = "Exibir Histórico Movimentação"
        '
        'cmb_Exibir_Historico_Movimentacao
        '
        Me.cmb_Exibir_Historico_Movimentacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Exibir_Historico_Movimentacao.FormattingEnabled = True
        Me.cmb_Exibir_Historico_Movimentacao.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Exibir_Historico_Movimentacao.Location = New System.Drawing.Point(173, 397)
        Me.cmb_Exibir_Historico_Movimentacao.Name = "cmb_Exibir_Historico_Movimentacao"
        Me.cmb_Exibir_Historico_Movimentacao.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Exibir_Historico_Movimentacao.TabIndex = 26
        Me.cmb_Exibir_Historico_Movimentacao.Tag = "tag_Exibir_Historico_Movimentacao"
        '
        'Label122
        '
        Me.Label122.AutoSize = True
        Me.Label122.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label122.Location = New System.Drawing.Point(24, 377)
        Me.Label122.Name = "Label122"
        Me.Label122.Size = New System.Drawing.Size(133, 13)
        Me.Label122.TabIndex = 192
        Me.Label122.Tag = "tag_nrprotesto"
        Me.Label122.Text = "Dias para Desconto Boleto"
        '
        'txt_NrDias_Desconto_Boleto
        '
        Me.txt_NrDias_Desconto_Boleto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDias_Desconto_Boleto.Location = New System.Drawing.Point(173, 373)
        Me.txt_NrDias_Desconto_Boleto.Name = "txt_NrDias_Desconto_Boleto"
        Me.txt_NrDias_Desconto_Boleto.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrDias_Desconto_Boleto.TabIndex = 25
        Me.txt_NrDias_Desconto_Boleto.Tag = "tag_nrprotesto"
        Me.txt_NrDias_Desconto_Boleto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label121
        '
        Me.Label121.AutoSize = True
        Me.Label121.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label121.Location = New System.Drawing.Point(58, 259)
        Me.Label121.Name = "Label121"
        Me.Label121.Size = New System.Drawing.Size(99, 13)
        Me.Label121.TabIndex = 190
        Me.Label121.Tag = "tag_PrDesconto_Boleto"
        Me.Label121.Text = "% Desconto Boleto"
        '
        'txt_PrDesconto_Boleto
        '
        Me.txt_PrDesconto_Boleto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrDesconto_Boleto.Location = New System.Drawing.Point(173, 255)
        Me.txt_PrDesconto_Boleto.Name = "txt_PrDesconto_Boleto"
        Me.txt_PrDesconto_Boleto.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrDesconto_Boleto.TabIndex = 20
        Me.txt_PrDesconto_Boleto.Tag = "tag_PrDesconto_Boleto"
        Me.txt_PrDesconto_Boleto.Text = "0,00"
        Me.txt_PrDesconto_Boleto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lab_NrProtesto
        '
        Me.lab_NrProtesto.AutoSize = True
        Me.lab_NrProtesto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_NrProtesto.Location = New System.Drawing.Point(28, 353)
        Me.lab_NrProtesto.Name = "lab_NrProtesto"
        Me.lab_NrProtesto.Size = New System.Drawing.Size(129, 13)
        Me.lab_NrProtesto.TabIndex = 188
        Me.lab_NrProtesto.Tag = "tag_nrprotesto"
        Me.lab_NrProtesto.Text = "Dias para Protesto Boleto"
        '
        'txt_NrProtesto
        '
        Me.txt_NrProtesto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrProtesto.Location = New System.Drawing.Point(173, 349)
        Me.txt_NrProtesto.Name = "txt_NrProtesto"
        Me.txt_NrProtesto.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrProtesto.TabIndex = 24
        Me.txt_NrProtesto.Tag = "tag_nrprotesto"
        Me.txt_NrProtesto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(77, 235)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 186
        Me.Label9.Tag = "tag_PrJuros"
        Me.Label9.Text = "% Juros Boleto"
        '
        'txt_PrJuros
        '
        Me.txt_PrJuros.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrJuros.Location = New System.Drawing.Point(173, 231)
        Me.txt_PrJuros.Name = "txt_PrJuros"
        Me.txt_PrJuros.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrJuros.TabIndex = 19
        Me.txt_PrJuros.Tag = "tag_PrJuros"
        Me.txt_PrJuros.Text = "0,00"
        Me.txt_PrJuros.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt_PrMulta
        '
        Me.txt_PrMulta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_PrMulta.Location = New System.Drawing.Point(173, 207)
        Me.txt_PrMulta.Name = "txt_PrMulta"
        Me.txt_PrMulta.Size = New System.Drawing.Size(83, 21)
        Me.txt_PrMulta.TabIndex = 18
        Me.txt_PrMulta.Tag = "tag_PrMulta"
        Me.txt_PrMulta.Text = "0,00"
        Me.txt_PrMulta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label80.Location = New System.Drawing.Point(77, 211)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(80, 13)
        Me.Label80.TabIndex = 185
        Me.Label80.Tag = "tag_PrMulta"
        Me.Label80.Text = "% Multa Boleto"
        '
        'lbl_Moeda
        '
        Me.lbl_Moeda.AutoSize = True
        Me.lbl_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Moeda.Location = New System.Drawing.Point(260, 187)
        Me.lbl_Moeda.Name = "lbl_Moeda"
        Me.lbl_Moeda.Size = New System.Drawing.Size(47, 13)
        Me.lbl_Moeda.TabIndex = 182
        Me.lbl_Moeda.Text = "MOEDA"
        '
        'btn_Moeda
        '
        Me.btn_Moeda.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Moeda.Location = New System.Drawing.Point(233, 182)
        Me.btn_Moeda.Name = "btn_Moeda"
        Me.btn_Moeda.Size = New System.Drawing.Size(25, 23)
        Me.btn_Moeda.TabIndex = 15
        Me.btn_Moeda.TabStop = False
        Me.btn_Moeda.Tag = "tag_Moeda"
        Me.btn_Moeda.Text = "..."
        Me.btn_Moeda.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Moeda.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(118, 187)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(39, 13)
        Me.Label60.TabIndex = 181
        Me.Label60.Tag = "tag_Moeda"
        Me.Label60.Text = "Moeda"
        '
        'txt_Moeda
        '
        Me.txt_Moeda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Moeda.Location = New System.Drawing.Point(173, 183)
        Me.txt_Moeda.Name = "txt_Moeda"
        Me.txt_Moeda.Size = New System.Drawing.Size(60, 21)
        Me.txt_Moeda.TabIndex = 14
        Me.txt_Moeda.Tag = "tag_Moeda"
        Me.txt_Moeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Frete
        '
        Me.lbl_Frete.AutoSize = True
        Me.lbl_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Frete.Location = New System.Drawing.Point(260, 163)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(40, 13)
        Me.lbl_Frete.TabIndex = 178
        Me.lbl_Frete.Text = "FRETE"
        '
        'btn_Frete
        '
        Me.btn_Frete.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Frete.Location = New System.Drawing.Point(233, 158)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(25, 23)
        Me.btn_Frete.TabIndex = 13
        Me.btn_Frete.TabStop = False
        Me.btn_Frete.Tag = "tag_Frete"
        Me.btn_Frete.Text = "..."
        Me.btn_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Frete.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(124, 163)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(33, 13)
        Me.Label46.TabIndex = 177
        Me.Label46.Tag = "tag_Frete"
        Me.Label46.Text = "Frete"
        '
        'txt_Frete
        '
        Me.txt_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Frete.Location = New System.Drawing.Point(173, 159)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 21)
        Me.txt_Frete.TabIndex = 12
        Me.txt_Frete.Tag = "tag_Frete"
        Me.txt_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Transportador
        '
        Me.lbl_Transportador.AutoSize = True
        Me.lbl_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Transportador.Location = New System.Drawing.Point(260, 68)
        Me.lbl_Transportador.Name = "lbl_Transportador"
        Me.lbl_Transportador.Size = New System.Drawing.Size(106, 13)
        Me.lbl_Transportador.TabIndex = 127
        Me.lbl_Transportador.Text = "TRANSPORTADOR"
        '
        'btn_Transportador
        '
        Me.btn_Transportador.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Transportador.Location = New System.Drawing.Point(233, 63)
        Me.btn_Transportador.Name = "btn_Transportador"
        Me.btn_Transportador.Size = New System.Drawing.Size(25, 23)
        Me.btn_Transportador.TabIndex = 5
        Me.btn_Transportador.TabStop = False
        Me.btn_Transportador.Tag = "tag_Transportador"
        Me.btn_Transportador.Text = "..."
        Me.btn_Transportador.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Transportador.UseVisualStyleBackColor = True
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(81, 68)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(76, 13)
        Me.Label41.TabIndex = 126
        Me.Label41.Tag = "tag_Transportador"
        Me.Label41.Text = "Transportador"
        '
        'txt_Transportador
        '
        Me.txt_Transportador.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Transportador.Location = New System.Drawing.Point(173, 64)
        Me.txt_Transportador.Name = "txt_Transportador"
        Me.txt_Transportador.Size = New System.Drawing.Size(60, 21)
        Me.txt_Transportador.TabIndex = 4
        Me.txt_Transportador.Tag = "tag_Transportador"
        Me.txt_Transportador.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tabela_Preco
        '
        Me.lbl_Tabela_Preco.AutoSize = True
        Me.lbl_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tabela_Preco.Location = New System.Drawing.Point(260, 139)
        Me.lbl_Tabela_Preco.Name = "lbl_Tabela_Preco"
        Me.lbl_Tabela_Preco.Size = New System.Drawing.Size(88, 13)
        Me.lbl_Tabela_Preco.TabIndex = 121
        Me.lbl_Tabela_Preco.Text = "TABELA PRECO"
        '
        'btn_Tabela_Preco
        '
        Me.btn_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tabela_Preco.Location = New System.Drawing.Point(233, 134)
        Me.btn_Tabela_Preco.Name = "btn_Tabela_Preco"
        Me.btn_Tabela_Preco.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tabela_Preco.TabIndex = 11
        Me.btn_Tabela_Preco.TabStop = False
        Me.btn_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.btn_Tabela_Preco.Text = "..."
        Me.btn_Tabela_Preco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tabela_Preco.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(88, 139)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(69, 13)
        Me.Label48.TabIndex = 120
        Me.Label48.Tag = "tag_Tabela_Preco"
        Me.Label48.Text = "Tabela Preço"
        '
        'txt_Tabela_Preco
        '
        Me.txt_Tabela_Preco.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tabela_Preco.Location = New System.Drawing.Point(173, 135)
        Me.txt_Tabela_Preco.Name = "txt_Tabela_Preco"
        Me.txt_Tabela_Preco.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tabela_Preco.TabIndex = 10
        Me.txt_Tabela_Preco.Tag = "tag_Tabela_Preco"
        Me.txt_Tabela_Preco.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Forma_Pagamento
        '
        Me.lbl_Forma_Pagamento.AutoSize = True
        Me.lbl_Forma_Pagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Forma_Pagamento.Location = New System.Drawing.Point(260, 115)
        Me.lbl_Forma_Pagamento.Name = "lbl_Forma_Pagamento"
        Me.lbl_Forma_Pagamento.Size = New System.Drawing.Size(136, 13)
        Me.lbl_Forma_Pagamento.TabIndex = 115
        Me.lbl_Forma_Pagamento.Text = "FORMA DE PAGAMENTO"
        '
        'btn_Forma_Pagamento
        '
        Me.btn_Forma_Pagamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Forma_Pagamento.Location = New System.Drawing.Point(233, 110)
        Me.btn_Forma_Pagamento.Name = "btn_Forma_Pagamento"
        Me.btn_Forma_Pagamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Forma_Pagamento.TabIndex = 9
        Me.btn_Forma_Pagamento.TabStop = False
        Me.btn_Forma_Pagamento.Tag = "tag_Forma_Pagamento"
        Me.btn_Forma_Pagamento.Text = "..."
        Me.btn_Forma_Pagamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Forma_Pagamento.UseVisualStyleBackColor = True
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(63, 115)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(94, 13)
        Me.Label40.TabIndex = 114
        Me.Label40.Tag = "tag_Forma_Pagamento"
        Me.Label40.Text = "Forma Pagamento"
        '
        'txt_Forma_Pagamento
        '
        Me.txt_Forma_Pagamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Forma_Pagamento.Location = New System.Drawing.Point(173, 111)
        Me.txt_Forma_Pagamento.Name = "txt_Forma_Pagamento"
        Me.txt_Forma_Pagamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Forma_Pagamento.TabIndex = 8
        Me.txt_Forma_Pagamento.Tag = "tag_Forma_Pagamento"
        Me.txt_Forma_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.AutoSize = True
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(260, 91)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(64, 13)
        Me.lbl_Carteira.TabIndex = 113
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(233, 86)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 7
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Tag = "tag_Carteira"
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(111, 91)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(46, 13)
        Me.Label42.TabIndex = 112
        Me.Label42.Tag = "tag_Carteira"
        Me.Label42.Text = "Carteira"
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(173, 87)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 6
        Me.txt_Carteira.Tag = "tag_Carteira"
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.AutoSize = True
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(260, 20)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(65, 13)
        Me.lbl_Vendedor.TabIndex = 111
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(233, 15)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(25, 23)
        Me.btn_Vendedor.TabIndex = 1
        Me.btn_Vendedor.TabStop = False
        Me.btn_Vendedor.Tag = "tag_Vendedor"
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(104, 20)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(53, 13)
        Me.Label44.TabIndex = 110
        Me.Label44.Tag = "tag_Vendedor"
        Me.Label44.Text = "Vendedor"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(173, 16)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 0
        Me.txt_Vendedor.Tag = "tag_Vendedor"
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Convenio
        '
        Me.lbl_Convenio.AutoSize = True
        Me.lbl_Convenio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Convenio.Location = New System.Drawing.Point(260, 24)
        Me.lbl_Convenio.Name = "lbl_Convenio"
        Me.lbl_Convenio.Size = New System.Drawing.Size(62, 13)
        Me.lbl_Convenio.TabIndex = 277
        Me.lbl_Convenio.Tag = ""
        Me.lbl_Convenio.Text = "CONVENIO"
        '
        'btn_Convenio
        '
        Me.btn_Convenio.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Convenio.Location = New System.Drawing.Point(233, 19)
        Me.btn_Convenio.Name = "btn_Convenio"
        Me.btn_Convenio.Size = New System.Drawing.Size(25, 23)
        Me.btn_Convenio.TabIndex = 1
        Me.btn_Convenio.TabStop = False
        Me.btn_Convenio.Tag = "tag_Convenio"
        Me.btn_Convenio.Text = "..."
        Me.btn_Convenio.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Convenio.UseVisualStyleBackColor = True
        '
        'Label146
        '
        Me.Label146.AutoSize = True
        Me.Label146.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label146.Location = New System.Drawing.Point(105, 24)
        Me.Label146.Name = "Label146"
        Me.Label146.Size = New System.Drawing.Size(52, 13)
        Me.Label146.TabIndex = 276
        Me.Label146.Tag = "tag_Convenio"
        Me.Label146.Text = "Convênio"
        '
        'txt_Convenio
        '
        Me.txt_Convenio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Convenio.Location = New System.Drawing.Point(173, 20)
        Me.txt_Convenio.Name = "txt_Convenio"
        Me.txt_Convenio.Size = New System.Drawing.Size(60, 21)
        Me.txt_Convenio.TabIndex = 0
        Me.txt_Convenio.Tag = "tag_Convenio"
        Me.txt_Convenio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gb_Retencoes
        '
        Me.gb_Retencoes.Controls.Add(Me.Label131)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_PIS)
        Me.gb_Retencoes.Controls.Add(Me.Label132)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_CSLL)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_Cofins)
        Me.gb_Retencoes.Controls.Add(Me.Label133)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Desconta_RetencaoNF)
        Me.gb_Retencoes.Controls.Add(Me.Label78)
        Me.gb_Retencoes.Controls.Add(Me.Label120)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_ISS)
        Me.gb_Retencoes.Controls.Add(Me.Label127)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_IRRF)
        Me.gb_Retencoes.Controls.Add(Me.cmb_Retem_INSS)
        Me.gb_Retencoes.Controls.Add(Me.Label128)
        Me.gb_Retencoes.Location = New System.Drawing.Point(5, 6)
        Me.gb_Retencoes.Name = "gb_Retencoes"
        Me.gb_Retencoes.Size = New System.Drawing.Size(1207, 198)
        Me.gb_Retencoes.TabIndex = 55
        Me.gb_Retencoes.TabStop = False
        Me.gb_Retencoes.Tag = "tag_Configuracao_Retencoes"
        Me.gb_Retencoes.Text = " Configuração Retenções "
        '
        'Label131
        '
        Me.Label131.AutoSize = True
        Me.Label131.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label131.Location = New System.Drawing.Point(103, 120)
        Me.Label131.Name = "Label131"
        Me.Label131.Size = New System.Drawing.Size(57, 13)
        Me.Label131.TabIndex = 270
        Me.Label131.Tag = "tag_Retem_PIS"
        Me.Label131.Text = "Retem PIS"
        '
        'cmb_Retem_PIS
        '
        Me.cmb_Retem_PIS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_PIS.FormattingEnabled = True
        Me.cmb_Retem_PIS.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_PIS.Location = New System.Drawing.Point(176, 116)
        Me.cmb_Retem_PIS.Name = "cmb_Retem_PIS"
        Me.cmb_Retem_PIS.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_PIS.TabIndex = 4
        Me.cmb_Retem_PIS.Tag = "tag_Retem_PIS"
        '
        'Label132
        '
        Me.Label132.AutoSize = True
        Me.Label132.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label132.Location = New System.Drawing.Point(81, 144)
        Me.Label132.Name = "Label132"
        Me.Label132.Size = New System.Drawing.Size(79, 13)
        Me.Label132.TabIndex = 271
        Me.Label132.Tag = "tag_Retem_COFINS"
        Me.Label132.Text = "Retem COFINS"
        '
        'cmb_Retem_CSLL
        '
        Me.cmb_Retem_CSLL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_CSLL.FormattingEnabled = True
        Me.cmb_Retem_CSLL.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_CSLL.Location = New System.Drawing.Point(176, 164)
        Me.cmb_Retem_CSLL.Name = "cmb_Retem_CSLL"
        Me.cmb_Retem_CSLL.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_CSLL.TabIndex = 6
        Me.cmb_Retem_CSLL.Tag = "tag_Retem_CSLL"
        '
        'cmb_Retem_Cofins
        '
        Me.cmb_Retem_Cofins.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_Cofins.FormattingEnabled = True
        Me.cmb_Retem_Cofins.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_Cofins.Location = New System.Drawing.Point(176, 140)
        Me.cmb_Retem_Cofins.Name = "cmb_Retem_Cofins"
        Me.cmb_Retem_Cofins.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_Cofins.TabIndex = 5
        Me.cmb_Retem_Cofins.Tag = "tag_Retem_COFINS"
        '
        'Label133
        '
        Me.Label133.AutoSize = True
        Me.Label133.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label133.Location = New System.Drawing.Point(96, 168)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(64, 13)
        Me.Label133.TabIndex = 272
        Me.Label133.Tag = "tag_Retem_CSLL"
        Me.Label133.Text = "Retem CSLL"
        '
        'cmb_Desconta_RetencaoNF
        '
        Me.cmb_Desconta_RetencaoNF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Desconta_RetencaoNF.FormattingEnabled = True
        Me.cmb_Desconta_RetencaoNF.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Desconta_RetencaoNF.Location = New System.Drawing.Point(176, 20)
        Me.cmb_Desconta_RetencaoNF.Name = "cmb_Desconta_RetencaoNF"
        Me.cmb_Desconta_RetencaoNF.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Desconta_RetencaoNF.TabIndex = 0
        Me.cmb_Desconta_RetencaoNF.Tag = "tag_Desconta_RetencaoNF"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(11, 24)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(149, 13)
        Me.Label78.TabIndex = 191
        Me.Label78.Tag = "tag_Desconta_RetencaoNF"
        Me.Label78.Text = "Desconta Retenções Total NF"
        '
        'Label120
        '
        Me.Label120.AutoSize = True
        Me.Label120.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label120.Location = New System.Drawing.Point(103, 48)
        Me.Label120.Name = "Label120"
        Me.Label120.Size = New System.Drawing.Size(57, 13)
        Me.Label120.TabIndex = 258
        Me.Label120.Tag = "tag_Retem_ISS"
        Me.Label120.Text = "Retem ISS"
        '
        'cmb_Retem_ISS
        '
        Me.cmb_Retem_ISS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_ISS.FormattingEnabled = True
        Me.cmb_Retem_ISS.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_ISS.Location = New System.Drawing.Point(176, 44)
        Me.cmb_Retem_ISS.Name = "cmb_Retem_ISS"
        Me.cmb_Retem_ISS.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_ISS.TabIndex = 1
        Me.cmb_Retem_ISS.Tag = "tag_Retem_ISS"
        '
        'Label127
        '
        Me.Label127.AutoSize = True
        Me.Label127.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label127.Location = New System.Drawing.Point(96, 72)
        Me.Label127.Name = "Label127"
        Me.Label127.Size = New System.Drawing.Size(64, 13)
        Me.Label127.TabIndex = 264
        Me.Label127.Tag = "tag_Retem_INSS"
        Me.Label127.Text = "Retem INSS"
        '
        'cmb_Retem_IRRF
        '
        Me.cmb_Retem_IRRF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_IRRF.FormattingEnabled = True
        Me.cmb_Retem_IRRF.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_IRRF.Location = New System.Drawing.Point(176, 92)
        Me.cmb_Retem_IRRF.Name = "cmb_Retem_IRRF"
        Me.cmb_Retem_IRRF.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_IRRF.TabIndex = 3
        Me.cmb_Retem_IRRF.Tag = "tag_Retem_IRRF"
        '
        'cmb_Retem_INSS
        '
        Me.cmb_Retem_INSS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Retem_INSS.FormattingEnabled = True
        Me.cmb_Retem_INSS.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Retem_INSS.Location = New System.Drawing.Point(176, 68)
        Me.cmb_Retem_INSS.Name = "cmb_Retem_INSS"
        Me.cmb_Retem_INSS.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Retem_INSS.TabIndex = 2
        Me.cmb_Retem_INSS.Tag = "tag_Retem_INSS"
        '
        'Label128
        '
        Me.Label128.AutoSize = True
        Me.Label128.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label128.Location = New System.Drawing.Point(95, 96)
        Me.Label128.Name = "Label128"
        Me.Label128.Size = New System.Drawing.Size(65, 13)
        Me.Label128.TabIndex = 266
        Me.Label128.Tag = "tag_Retem_IRRF"
        Me.Label128.Text = "Retem IRRF"
        '
        'Label130
        '
        Me.Label130.AutoSize = True
        Me.Label130.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label130.Location = New System.Drawing.Point(9, 7)
        Me.Label130.Name = "Label130"
        Me.Label130.Size = New System.Drawing.Size(156, 13)
        Me.Label130.TabIndex = 270
        Me.Label130.Tag = "tag_NrDiasLibera_Venda"
        Me.Label130.Text = "Número de Dias Liberar Vendas"
        '
        'txt_NrDiasLibera_Venda
        '
        Me.txt_NrDiasLibera_Venda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrDiasLibera_Venda.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrDiasLibera_Venda.Name = "txt_NrDiasLibera_Venda"
        Me.txt_NrDiasLibera_Venda.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrDiasLibera_Venda.TabIndex = 50
        Me.txt_NrDiasLibera_Venda.Tag = "tag_NrDiasLibera_Venda"
        Me.txt_NrDiasLibera_Venda.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmb_Entidade_Publica
        '
        Me.cmb_Entidade_Publica.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Entidade_Publica.FormattingEnabled = True
        Me.cmb_Entidade_Publica.Items.AddRange(New Object() {"Configuração Padrão", "Entidade Pública", "Cooperativa"})
        Me.cmb_Entidade_Publica.Location = New System.Drawing.Point(181, 3)
        Me.cmb_Entidade_Publica.Name = "cmb_Entidade_Publica"
        Me.cmb_Entidade_Publica.Size = New System.Drawing.Size(158, 21)
        Me.cmb_Entidade_Publica.TabIndex = 19
        Me.cmb_Entidade_Publica.Tag = "tag_Entidade_Publica"
        '
        'Label129
        '
        Me.Label129.AutoSize = True
        Me.Label129.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label129.Location = New System.Drawing.Point(34, 7)
        Me.Label129.Name = "Label129"
        Me.Label129.Size = New System.Drawing.Size(131, 13)
        Me.Label129.TabIndex = 268
        Me.Label129.Tag = "tag_Entidade_Publica"
        Me.Label129.Text = "Configuração da Entidade"
        '
        'txt_NrSequencial
        '
        Me.txt_NrSequencial.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrSequencial.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrSequencial.Name = "txt_NrSequencial"
        Me.txt_NrSequencial.Size = New System.Drawing.Size(60, 21)
        Me.txt_NrSequencial.TabIndex = 60
        Me.txt_NrSequencial.Tag = "tag_NrSequencial"
        Me.txt_NrSequencial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label125
        '
        Me.Label125.AutoSize = True
        Me.Label125.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label125.Location = New System.Drawing.Point(102, 6)
        Me.Label125.Name = "Label125"
        Me.Label125.Size = New System.Drawing.Size(58, 13)
        Me.Label125.TabIndex = 262
        Me.Label125.Tag = "tag_NrSequencial"
        Me.Label125.Text = "Sequencial"
        '
        'Label124
        '
        Me.Label124.AutoSize = True
        Me.Label124.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label124.Location = New System.Drawing.Point(126, 124)
        Me.Label124.Name = "Label124"
        Me.Label124.Size = New System.Drawing.Size(37, 13)
        Me.Label124.TabIndex = 260
        Me.Label124.Tag = ""
        Me.Label124.Text = "Ativo"
        '
        'cmb_Ativo
        '
        Me.cmb_Ativo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Ativo.FormattingEnabled = True
        Me.cmb_Ativo.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Ativo.Location = New System.Drawing.Point(179, 119)
        Me.cmb_Ativo.Name = "cmb_Ativo"
        Me.cmb_Ativo.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Ativo.TabIndex = 6
        Me.cmb_Ativo.Tag = ""
        '
        'cmb_Vender_Preco_Custo_Medio
        '
        Me.cmb_Vender_Preco_Custo_Medio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_Vender_Preco_Custo_Medio.FormattingEnabled = True
        Me.cmb_Vender_Preco_Custo_Medio.Items.AddRange(New Object() {"Não", "Sim"})
        Me.cmb_Vender_Preco_Custo_Medio.Location = New System.Drawing.Point(181, 3)
        Me.cmb_Vender_Preco_Custo_Medio.Name = "cmb_Vender_Preco_Custo_Medio"
        Me.cmb_Vender_Preco_Custo_Medio.Size = New System.Drawing.Size(60, 21)
        Me.cmb_Vender_Preco_Custo_Medio.TabIndex = 15
        Me.cmb_Vender_Preco_Custo_Medio.Tag = "tag_Vender_Preco_Custo_Medio"
        '
        'Label119
        '
        Me.Label119.AutoSize = True
        Me.Label119.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label119.Location = New System.Drawing.Point(39, 7)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(126, 13)
        Me.Label119.TabIndex = 256
        Me.Label119.Tag = "tag_Vender_Preco_Custo_Medio"
        Me.Label119.Text = "Vender pelo Custo Médio"
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(39, 7)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(126, 13)
        Me.Label118.TabIndex = 254
        Me.Label118.Tag = "tag_NrRegistro_Junta"
        Me.Label118.Text = "Registro Junta Comercial"
        '
        'txt_NrRegistro_Junta
        '
        Me.txt_NrRegistro_Junta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NrRegistro_Junta.Location = New System.Drawing.Point(181, 3)
        Me.txt_NrRegistro_Junta.MaxLength = 50
        Me.txt_NrRegistro_Junta.Name = "txt_NrRegistro_Junta"
        Me.txt_NrRegistro_Junta.Size = New System.Drawing.Size(232, 21)
        Me.txt_NrRegistro_Junta.TabIndex = 25
        Me.txt_NrRegistro_Junta.Tag = "tag_NrRegistro_Junta"
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label116.Location = New System.Drawing.Point(21, 7)
        Me.Label116.Name = "Label116"
        Me.Label116.Size = New System.Drawing.Size(144, 13)
        Me.Label116.TabIndex = 252
        Me.Label116.Tag = "tag_DtRegistro_Junta"
        Me.Label116.Text = "Dt. Registro Junta Comercial"
        '
        'txt_DtRegistro_Junta
        '
        Me.txt_DtRegistro_Junta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtRegistro_Junta.Location = New System.Drawing.Point(181, 3)
        Me.txt_DtRegistro_Junta.MaxLength = 10
        Me.txt_DtRegistro_Junta.Name = "txt_DtRegistro_Junta"
        Me.txt_DtRegistro_Junta.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtRegistro_Junta.TabIndex = 26
        Me.txt_DtRegistro_Junta.Tag = "tag_DtRegistro_Junta"
        Me.txt_DtRegistro_Junta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'gb_Conjuge
        '
        Me.gb_Conjuge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gb_Conjuge.Controls.Add(Me.txt_CPF_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.txt_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label32)
        Me.gb_Conjuge.Controls.Add(Me.Label79)
        Me.gb_Conjuge.Controls.Add(Me.txt_DtNascimento_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.txt_Profissao_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label87)
        Me.gb_Conjuge.Controls.Add(Me.txt_Empresa_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label88)
        Me.gb_Conjuge.Controls.Add(Me.Label89)
        Me.gb_Conjuge.Controls.Add(Me.txt_Endereco_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label91)
        Me.gb_Conjuge.Controls.Add(Me.txt_Bairro_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label90)
        Me.gb_Conjuge.Controls.Add(Me.txt_Complemento_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.txt_Cidade_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label93)
        Me.gb_Conjuge.Controls.Add(Me.btn_Cidade_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.lbl_Cidade_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label94)
        Me.gb_Conjuge.Controls.Add(Me.txt_CEP_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label101)
        Me.gb_Conjuge.Controls.Add(Me.Label95)
        Me.gb_Conjuge.Controls.Add(Me.Label100)
        Me.gb_Conjuge.Controls.Add(Me.txt_DtAdmissao_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.txt_RG_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label97)
        Me.gb_Conjuge.Controls.Add(Me.txt_VlSalario_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.txt_NrDDD_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label99)
        Me.gb_Conjuge.Controls.Add(Me.txt_Telefone_Trabalho_Conjuge)
        Me.gb_Conjuge.Controls.Add(Me.Label98)
        Me.gb_Conjuge.Controls.Add(Me.Label96)
        Me.gb_Conjuge.Controls.Add(Me.txt_Email_Conjuge)
        Me.gb_Conjuge.Location = New System.Drawing.Point(8, 6)
        Me.gb_Conjuge.Name = "gb_Conjuge"
        Me.gb_Conjuge.Size = New System.Drawing.Size(1204, 411)
        Me.gb_Conjuge.TabIndex = 67
        Me.gb_Conjuge.TabStop = False
        Me.gb_Conjuge.Tag = "tag_Conjuge"
        Me.gb_Conjuge.Text = " Cônjuge "
        '
        'txt_CPF_Conjuge
        '
        Me.txt_CPF_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CPF_Conjuge.Location = New System.Drawing.Point(172, 380)
        Me.txt_CPF_Conjuge.MaxLength = 14
        Me.txt_CPF_Conjuge.Name = "txt_CPF_Conjuge"
        Me.txt_CPF_Conjuge.Size = New System.Drawing.Size(116, 21)
        Me.txt_CPF_Conjuge.TabIndex = 16
        Me.txt_CPF_Conjuge.Tag = "tag_CPF_Conjuge"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label79.Location = New System.Drawing.Point(76, 48)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(80, 13)
        Me.Label79.TabIndex = 192
        Me.Label79.Tag = "tag_DtNascimento_Conjuge"
        Me.Label79.Text = "Dt. Nascimento"
        '
        'txt_DtNascimento_Conjuge
        '
        Me.txt_DtNascimento_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtNascimento_Conjuge.Location = New System.Drawing.Point(172, 44)
        Me.txt_DtNascimento_Conjuge.MaxLength = 10
        Me.txt_DtNascimento_Conjuge.Name = "txt_DtNascimento_Conjuge"
        Me.txt_DtNascimento_Conjuge.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtNascimento_Conjuge.TabIndex = 1
        Me.txt_DtNascimento_Conjuge.Tag = "tag_DtNascimento_Conjuge"
        Me.txt_DtNascimento_Conjuge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_Profissao_Conjuge
        '
        Me.txt_Profissao_Conjuge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Profissao_Conjuge.Location = New System.Drawing.Point(172, 68)
        Me.txt_Profissao_Conjuge.MaxLength = 50
    End Sub

End Class
