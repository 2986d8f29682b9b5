Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    'O Windows Form Designer requer o método a seguir
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.DefaultCellStyle = DataGridViewCellStyle26
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.Name = "VL_UNITARIO_ULTIMOS_ORCAMENTOS"
        Me.VL_UNITARIO_ULTIMOS_ORCAMENTOS.Width = 75
        '
        'tb_ContasReceber
        '
        Me.tb_ContasReceber.Controls.Add(Me.dgv_Contas_AReceber)
        Me.tb_ContasReceber.Location = New System.Drawing.Point(4, 22)
        Me.tb_ContasReceber.Name = "tb_ContasReceber"
        Me.tb_ContasReceber.Padding = New System.Windows.Forms.Padding(3)
        Me.tb_ContasReceber.Size = New System.Drawing.Size(764, 192)
        Me.tb_ContasReceber.TabIndex = 1
        Me.tb_ContasReceber.Text = "Contas Receber"
        Me.tb_ContasReceber.UseVisualStyleBackColor = True
        '
        'dgv_Contas_AReceber
        '
        Me.dgv_Contas_AReceber.AllowUserToAddRows = False
        Me.dgv_Contas_AReceber.AllowUserToDeleteRows = False
        Me.dgv_Contas_AReceber.AllowUserToOrderColumns = True
        Me.dgv_Contas_AReceber.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Contas_AReceber.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Contas_AReceber.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Contas_AReceber.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_LANCAMENTO, Me.DT_EMISSAO, Me.DT_VENCIMENTO, Me.NR_PARCELA, Me.NR_DOCUMENTO, Me.VL_PARCELA, Me.VL_SALDO, Me.CD_NOTA_FATURAMENTO})
        Me.dgv_Contas_AReceber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Contas_AReceber.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Contas_AReceber.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Contas_AReceber.Name = "dgv_Contas_AReceber"
        Me.dgv_Contas_AReceber.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Contas_AReceber.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Contas_AReceber.RowsDefaultCellStyle = DataGridViewCellStyle27
        Me.dgv_Contas_AReceber.RowTemplate.Height = 16
        Me.dgv_Contas_AReceber.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Contas_AReceber.Size = New System.Drawing.Size(758, 186)
        Me.dgv_Contas_AReceber.TabIndex = 107
        '
        'CD_LANCAMENTO
        '
        Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_LANCAMENTO.DefaultCellStyle = DataGridViewCellStyle28
        Me.CD_LANCAMENTO.HeaderText = "Cód."
        Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.Visible = False
        Me.CD_LANCAMENTO.Width = 56
        '
        'DT_EMISSAO
        '
        Me.DT_EMISSAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle30.Format = "d"
        DataGridViewCellStyle30.NullValue = Nothing
        Me.DT_EMISSAO.DefaultCellStyle = DataGridViewCellStyle30
        Me.DT_EMISSAO.FillWeight = 129.813!
        Me.DT_EMISSAO.HeaderText = "Emissão"
        Me.DT_EMISSAO.Name = "DT_EMISSAO"
        Me.DT_EMISSAO.Width = 75
        '
        'DT_VENCIMENTO
        '
        Me.DT_VENCIMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_VENCIMENTO.DataPropertyName = "DT_VENCIMENTO"
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle32.Format = "d"
        DataGridViewCellStyle32.NullValue = Nothing
        Me.DT_VENCIMENTO.DefaultCellStyle = DataGridViewCellStyle32
        Me.DT_VENCIMENTO.FillWeight = 121.0039!
        Me.DT_VENCIMENTO.HeaderText = "Vencimento"
        Me.DT_VENCIMENTO.Name = "DT_VENCIMENTO"
        Me.DT_VENCIMENTO.Width = 85
        '
        'NR_PARCELA
        '
        Me.NR_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_PARCELA.DataPropertyName = "NR_PARCELA"
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NR_PARCELA.DefaultCellStyle = DataGridViewCellStyle35
        Me.NR_PARCELA.FillWeight = 47.70442!
        Me.NR_PARCELA.HeaderText = "PR"
        Me.NR_PARCELA.Name = "NR_PARCELA"
        Me.NR_PARCELA.Width = 30
        '
        'NR_DOCUMENTO
        '
        Me.NR_DOCUMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_DOCUMENTO.DataPropertyName = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.FillWeight = 133.8891!
        Me.NR_DOCUMENTO.HeaderText = "Doc."
        Me.NR_DOCUMENTO.Name = "NR_DOCUMENTO"
        Me.NR_DOCUMENTO.Width = 50
        '
        'VL_PARCELA
        '
        Me.VL_PARCELA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_PARCELA.DataPropertyName = "VL_PARCELA"
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle40.Format = "N2"
        DataGridViewCellStyle40.NullValue = Nothing
        Me.VL_PARCELA.DefaultCellStyle = DataGridViewCellStyle40
        Me.VL_PARCELA.FillWeight = 150.7209!
        Me.VL_PARCELA.HeaderText = "Parcela"
        Me.VL_PARCELA.Name = "VL_PARCELA"
        Me.VL_PARCELA.Width = 80
        '
        'VL_SALDO
        '
        Me.VL_SALDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.VL_SALDO.DataPropertyName = "VL_SALDO"
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle41.Format = "N2"
        DataGridViewCellStyle41.NullValue = Nothing
        Me.VL_SALDO.DefaultCellStyle = DataGridViewCellStyle41
        Me.VL_SALDO.FillWeight = 72.69415!
        Me.VL_SALDO.HeaderText = "Vl. Saldo"
        Me.VL_SALDO.Name = "VL_SALDO"
        '
        'CD_NOTA_FATURAMENTO
        '
        Me.CD_NOTA_FATURAMENTO.DataPropertyName = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.HeaderText = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Name = "CD_NOTA_FATURAMENTO"
        Me.CD_NOTA_FATURAMENTO.Visible = False
        Me.CD_NOTA_FATURAMENTO.Width = 161
        '
        'tab_Credito
        '
        Me.tab_Credito.Controls.Add(Me.ed_VlSaldo_Limite_Credito)
        Me.tab_Credito.Controls.Add(Me.Label7)
        Me.tab_Credito.Controls.Add(Me.ed_VlLimite_Credito)
        Me.tab_Credito.Controls.Add(Me.Label75)
        Me.tab_Credito.Controls.Add(Me.dgv_Historico_Alteracoes)
        Me.tab_Credito.Location = New System.Drawing.Point(4, 22)
        Me.tab_Credito.Name = "tab_Credito"
        Me.tab_Credito.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Credito.Size = New System.Drawing.Size(764, 192)
        Me.tab_Credito.TabIndex = 2
        Me.tab_Credito.Text = "Limite Crédito"
        Me.tab_Credito.UseVisualStyleBackColor = True
        '
        'ed_VlSaldo_Limite_Credito
        '
        Me.ed_VlSaldo_Limite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlSaldo_Limite_Credito.Location = New System.Drawing.Point(135, 259)
        Me.ed_VlSaldo_Limite_Credito.Name = "ed_VlSaldo_Limite_Credito"
        Me.ed_VlSaldo_Limite_Credito.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlSaldo_Limite_Credito.TabIndex = 217
        Me.ed_VlSaldo_Limite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 263)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 218
        Me.Label7.Text = "Saldo Limite Crédito"
        '
        'ed_VlLimite_Credito
        '
        Me.ed_VlLimite_Credito.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_VlLimite_Credito.Location = New System.Drawing.Point(135, 235)
        Me.ed_VlLimite_Credito.Name = "ed_VlLimite_Credito"
        Me.ed_VlLimite_Credito.Size = New System.Drawing.Size(86, 21)
        Me.ed_VlLimite_Credito.TabIndex = 215
        Me.ed_VlLimite_Credito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.Location = New System.Drawing.Point(11, 239)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(99, 13)
        Me.Label75.TabIndex = 216
        Me.Label75.Text = "Valor Limite Crédito"
        '
        'dgv_Historico_Alteracoes
        '
        Me.dgv_Historico_Alteracoes.AllowUserToAddRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToDeleteRows = False
        Me.dgv_Historico_Alteracoes.AllowUserToOrderColumns = True
        Me.dgv_Historico_Alteracoes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Historico_Alteracoes.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Historico_Alteracoes.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DT_CADASTRO, Me.DS_LOGIN, Me.VL_LIMITE_ANTERIOR, Me.VL_LIMITE_ATUAL})
        Me.dgv_Historico_Alteracoes.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgv_Historico_Alteracoes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Historico_Alteracoes.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Historico_Alteracoes.Name = "dgv_Historico_Alteracoes"
        Me.dgv_Historico_Alteracoes.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Historico_Alteracoes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Historico_Alteracoes.RowsDefaultCellStyle = DataGridViewCellStyle42
        Me.dgv_Historico_Alteracoes.RowTemplate.Height = 16
        Me.dgv_Historico_Alteracoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Historico_Alteracoes.Size = New System.Drawing.Size(758, 218)
        Me.dgv_Historico_Alteracoes.TabIndex = 10
        '
        'DT_CADASTRO
        '
        Me.DT_CADASTRO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_CADASTRO.DataPropertyName = "DT_CADASTRO"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.NullValue = Nothing
        Me.DT_CADASTRO.DefaultCellStyle = DataGridViewCellStyle4
        Me.DT_CADASTRO.FillWeight = 77.7769!
        Me.DT_CADASTRO.HeaderText = "Dt. Alteração"
        Me.DT_CADASTRO.Name = "DT_CADASTRO"
        '
        'DS_LOGIN
        '
        Me.DS_LOGIN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_LOGIN.DataPropertyName = "DS_LOGIN"
        Me.DS_LOGIN.HeaderText = "Usuário"
        Me.DS_LOGIN.Name = "DS_LOGIN"
        '
        'VL_LIMITE_ANTERIOR
        '
        Me.VL_LIMITE_ANTERIOR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ANTERIOR.DataPropertyName = "VL_LIMITE_ANTERIOR"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ANTERIOR.DefaultCellStyle = DataGridViewCellStyle5
        Me.VL_LIMITE_ANTERIOR.HeaderText = "Vl. Limite Anterior"
        Me.VL_LIMITE_ANTERIOR.Name = "VL_LIMITE_ANTERIOR"
        '
        'VL_LIMITE_ATUAL
        '
        Me.VL_LIMITE_ATUAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_LIMITE_ATUAL.DataPropertyName = "VL_LIMITE_ATUAL"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_LIMITE_ATUAL.DefaultCellStyle = DataGridViewCellStyle6
        Me.VL_LIMITE_ATUAL.HeaderText = "Vl. Limite Atual"
        Me.VL_LIMITE_ATUAL.Name = "VL_LIMITE_ATUAL"
        '
        'tab_Observacoes
        '
        Me.tab_Observacoes.Controls.Add(Me.ed_Comentarios)
        Me.tab_Observacoes.Controls.Add(Me.Label62)
        Me.tab_Observacoes.Controls.Add(Me.Label29)
        Me.tab_Observacoes.Controls.Add(Me.ed_OBSCliente)
        Me.tab_Observacoes.Location = New System.Drawing.Point(4, 22)
        Me.tab_Observacoes.Name = "tab_Observacoes"
        Me.tab_Observacoes.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Observacoes.Size = New System.Drawing.Size(764, 192)
        Me.tab_Observacoes.TabIndex = 3
        Me.tab_Observacoes.Text = "Observações"
        Me.tab_Observacoes.UseVisualStyleBackColor = True
        '
        'ed_Comentarios
        '
        Me.ed_Comentarios.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Comentarios.Location = New System.Drawing.Point(6, 103)
        Me.ed_Comentarios.MaxLength = 5000
        Me.ed_Comentarios.Multiline = True
        Me.ed_Comentarios.Name = "ed_Comentarios"
        Me.ed_Comentarios.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ed_Comentarios.Size = New System.Drawing.Size(458, 89)
        Me.ed_Comentarios.TabIndex = 179
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(3, 87)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(143, 13)
        Me.Label62.TabIndex = 181
        Me.Label62.Text = "Comentários Sobre o Cliente"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(3, 5)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(145, 13)
        Me.Label29.TabIndex = 180
        Me.Label29.Text = "Observações sobre o Cliente"
        '
        'ed_OBSCliente
        '
        Me.ed_OBSCliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_OBSCliente.Location = New System.Drawing.Point(6, 21)
        Me.ed_OBSCliente.MaxLength = 500
        Me.ed_OBSCliente.Multiline = True
        Me.ed_OBSCliente.Name = "ed_OBSCliente"
        Me.ed_OBSCliente.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ed_OBSCliente.Size = New System.Drawing.Size(458, 50)
        Me.ed_OBSCliente.TabIndex = 178
        '
        'tab_Pedidos_Cliente
        '
        Me.tab_Pedidos_Cliente.Controls.Add(Me.dgv_Orcamentos_Clientes)
        Me.tab_Pedidos_Cliente.Controls.Add(Me.dgv_Pedidos_Itens)
        Me.tab_Pedidos_Cliente.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pedidos_Cliente.Name = "tab_Pedidos_Cliente"
        Me.tab_Pedidos_Cliente.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pedidos_Cliente.Size = New System.Drawing.Size(764, 192)
        Me.tab_Pedidos_Cliente.TabIndex = 4
        Me.tab_Pedidos_Cliente.Text = "Últimos Orç. do Cliente"
        Me.tab_Pedidos_Cliente.UseVisualStyleBackColor = True
        '
        'dgv_Orcamentos_Clientes
        '
        Me.dgv_Orcamentos_Clientes.AllowUserToAddRows = False
        Me.dgv_Orcamentos_Clientes.AllowUserToDeleteRows = False
        Me.dgv_Orcamentos_Clientes.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Orcamentos_Clientes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Orcamentos_Clientes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ORCAMENTO, Me.DT_EMISSAO_ORCAMENTO, Me.DS_STATUS_ORCAMENTO, Me.VL_TOTAL_ORCAMENTO})
        Me.dgv_Orcamentos_Clientes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Orcamentos_Clientes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Orcamentos_Clientes.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Orcamentos_Clientes.MultiSelect = False
        Me.dgv_Orcamentos_Clientes.Name = "dgv_Orcamentos_Clientes"
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Orcamentos_Clientes.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgv_Orcamentos_Clientes.RowTemplate.Height = 16
        Me.dgv_Orcamentos_Clientes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Orcamentos_Clientes.Size = New System.Drawing.Size(758, 64)
        Me.dgv_Orcamentos_Clientes.TabIndex = 107
        '
        'CD_ORCAMENTO
        '
        Me.CD_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ORCAMENTO.DataPropertyName = "CD_ORCAMENTO"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle9
        Me.CD_ORCAMENTO.FillWeight = 10.15228!
        Me.CD_ORCAMENTO.HeaderText = "Cód."
        Me.CD_ORCAMENTO.Name = "CD_ORCAMENTO"
        Me.CD_ORCAMENTO.Width = 75
        '
        'DT_EMISSAO_ORCAMENTO
        '
        Me.DT_EMISSAO_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ORCAMENTO.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.Format = "d"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.DT_EMISSAO_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle10
        Me.DT_EMISSAO_ORCAMENTO.HeaderText = "Emissão"
        Me.DT_EMISSAO_ORCAMENTO.Name = "DT_EMISSAO_ORCAMENTO"
        '
        'DS_STATUS_ORCAMENTO
        '
        Me.DS_STATUS_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_STATUS_ORCAMENTO.DataPropertyName = "DS_STATUS"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_STATUS_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle11
        Me.DS_STATUS_ORCAMENTO.HeaderText = "Status"
        Me.DS_STATUS_ORCAMENTO.Name = "DS_STATUS_ORCAMENTO"
        '
        'VL_TOTAL_ORCAMENTO
        '
        Me.VL_TOTAL_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ORCAMENTO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle12
        Me.VL_TOTAL_ORCAMENTO.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ORCAMENTO.Name = "VL_TOTAL_ORCAMENTO"
        Me.VL_TOTAL_ORCAMENTO.Width = 125
        '
        'dgv_Pedidos_Itens
        '
        Me.dgv_Pedidos_Itens.AllowUserToAddRows = False
        Me.dgv_Pedidos_Itens.AllowUserToDeleteRows = False
        Me.dgv_Pedidos_Itens.AllowUserToOrderColumns = True
        Me.dgv_Pedidos_Itens.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_Pedidos_Itens.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pedidos_Itens.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pedidos_Itens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ITEM_ORCAMENTO, Me.CD_MATERIAL_ITEM_ORCAMENTO, Me.DS_MATERIAL_ITEM_ORCAMENTO, Me.NR_QUANTIDADE_ITEM_ORCAMENTO, Me.VL_UNITARIO_ITEM_ORCAMENTO, Me.VL_TOTAL_ITEM_ORCAMENTO})
        Me.dgv_Pedidos_Itens.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgv_Pedidos_Itens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Pedidos_Itens.Location = New System.Drawing.Point(3, 67)
        Me.dgv_Pedidos_Itens.MultiSelect = False
        Me.dgv_Pedidos_Itens.Name = "dgv_Pedidos_Itens"
        Me.dgv_Pedidos_Itens.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_Pedidos_Itens.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Pedidos_Itens.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.dgv_Pedidos_Itens.RowTemplate.Height = 16
        Me.dgv_Pedidos_Itens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pedidos_Itens.Size = New System.Drawing.Size(758, 122)
        Me.dgv_Pedidos_Itens.TabIndex = 106
        '
        'CD_ITEM_ORCAMENTO
        '
        Me.CD_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ITEM_ORCAMENTO.DataPropertyName = "CD_ITEM"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle15
        Me.CD_ITEM_ORCAMENTO.FillWeight = 47.70442!
        Me.CD_ITEM_ORCAMENTO.HeaderText = "Item"
        Me.CD_ITEM_ORCAMENTO.Name = "CD_ITEM_ORCAMENTO"
        Me.CD_ITEM_ORCAMENTO.Width = 40
        '
        'CD_MATERIAL_ITEM_ORCAMENTO
        '
        Me.CD_MATERIAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_MATERIAL_ITEM_ORCAMENTO.DataPropertyName = "CD_MATERIAL"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CD_MATERIAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle16
        Me.CD_MATERIAL_ITEM_ORCAMENTO.HeaderText = "Cód."
        Me.CD_MATERIAL_ITEM_ORCAMENTO.Name = "CD_MATERIAL_ITEM_ORCAMENTO"
        Me.CD_MATERIAL_ITEM_ORCAMENTO.Width = 40
        '
        'DS_MATERIAL_ITEM_ORCAMENTO
        '
        Me.DS_MATERIAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_MATERIAL_ITEM_ORCAMENTO.DataPropertyName = "DS_MATERIAL"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.Format = "d"
        DataGridViewCellStyle17.NullValue = Nothing
        Me.DS_MATERIAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle17
        Me.DS_MATERIAL_ITEM_ORCAMENTO.FillWeight = 129.813!
        Me.DS_MATERIAL_ITEM_ORCAMENTO.HeaderText = "Produto"
        Me.DS_MATERIAL_ITEM_ORCAMENTO.Name = "DS_MATERIAL_ITEM_ORCAMENTO"
        '
        'NR_QUANTIDADE_ITEM_ORCAMENTO
        '
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N2"
        DataGridViewCellStyle18.NullValue = Nothing
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle18
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.HeaderText = "Quant."
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.Name = "NR_QUANTIDADE_ITEM_ORCAMENTO"
        Me.NR_QUANTIDADE_ITEM_ORCAMENTO.Width = 80
        '
        'VL_UNITARIO_ITEM_ORCAMENTO
        '
        Me.VL_UNITARIO_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ITEM_ORCAMENTO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle19
        Me.VL_UNITARIO_ITEM_ORCAMENTO.HeaderText = "Vl. Unit."
        Me.VL_UNITARIO_ITEM_ORCAMENTO.Name = "VL_UNITARIO_ITEM_ORCAMENTO"
        Me.VL_UNITARIO_ITEM_ORCAMENTO.Width = 80
        '
        'VL_TOTAL_ITEM_ORCAMENTO
        '
        Me.VL_TOTAL_ITEM_ORCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_ITEM_ORCAMENTO.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL_ITEM_ORCAMENTO.DefaultCellStyle = DataGridViewCellStyle20
        Me.VL_TOTAL_ITEM_ORCAMENTO.HeaderText = "Vl. Total"
        Me.VL_TOTAL_ITEM_ORCAMENTO.Name = "VL_TOTAL_ITEM_ORCAMENTO"
        '
        'tab_Ultimas_NF
        '
        Me.tab_Ultimas_NF.Controls.Add(Me.dgv_UltimaVenda)
        Me.tab_Ultimas_NF.Location = New System.Drawing.Point(4, 22)
        Me.tab_Ultimas_NF.Name = "tab_Ultimas_NF"
        Me.tab_Ultimas_NF.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Ultimas_NF.Size = New System.Drawing.Size(764, 192)
        Me.tab_Ultimas_NF.TabIndex = 5
        Me.tab_Ultimas_NF.Text = "Últimas NF"
        Me.tab_Ultimas_NF.UseVisualStyleBackColor = True
        '
        'dgv_UltimaVenda
        '
        Me.dgv_UltimaVenda.AllowUserToAddRows = False
        Me.dgv_UltimaVenda.AllowUserToDeleteRows = False
        Me.dgv_UltimaVenda.AllowUserToOrderColumns = True
        Me.dgv_UltimaVenda.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgv_UltimaVenda.BackgroundColor = System.Drawing.Color.White
        Me.dgv_UltimaVenda.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_UltimaVenda.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DS_ENTIDADE_ULTIMA_NF, Me.DT_EMISSAO_ULTIMA_NF, Me.NR_QUANTIDADE_ULTIMA_NF, Me.VL_UNITARIO_ULTIMA_NF, Me.DS_MATERIAL_ULTIMA_NF})
        Me.dgv_UltimaVenda.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_UltimaVenda.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_UltimaVenda.Location = New System.Drawing.Point(3, 3)
        Me.dgv_UltimaVenda.Name = "dgv_UltimaVenda"
        Me.dgv_UltimaVenda.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgv_UltimaVenda.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_UltimaVenda.RowsDefaultCellStyle = DataGridViewCellStyle21
        Me.dgv_UltimaVenda.RowTemplate.Height = 16
        Me.dgv_UltimaVenda.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_UltimaVenda.Size = New System.Drawing.Size(758, 186)
        Me.dgv_UltimaVenda.TabIndex = 6
        '
        'DS_ENTIDADE_ULTIMA_NF
        '
        Me.DS_ENTIDADE_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DS_ENTIDADE_ULTIMA_NF.DataPropertyName = "DS_ENTIDADE"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DS_ENTIDADE_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle22
        Me.DS_ENTIDADE_ULTIMA_NF.HeaderText = "Entidade"
        Me.DS_ENTIDADE_ULTIMA_NF.Name = "DS_ENTIDADE_ULTIMA_NF"
        '
        'DT_EMISSAO_ULTIMA_NF
        '
        Me.DT_EMISSAO_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_EMISSAO_ULTIMA_NF.DataPropertyName = "DT_EMISSAO"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle23.Format = "d"
        DataGridViewCellStyle23.NullValue = Nothing
        Me.DT_EMISSAO_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle23
        Me.DT_EMISSAO_ULTIMA_NF.FillWeight = 129.813!
        Me.DT_EMISSAO_ULTIMA_NF.HeaderText = "Dt. Venda"
        Me.DT_EMISSAO_ULTIMA_NF.Name = "DT_EMISSAO_ULTIMA_NF"
        Me.DT_EMISSAO_ULTIMA_NF.Width = 70
        '
        'NR_QUANTIDADE_ULTIMA_NF
        '
        Me.NR_QUANTIDADE_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_QUANTIDADE_ULTIMA_NF.DataPropertyName = "NR_QUANTIDADE"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Format = "N2"
        DataGridViewCellStyle24.NullValue = Nothing
        Me.NR_QUANTIDADE_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle24
        Me.NR_QUANTIDADE_ULTIMA_NF.FillWeight = 77.7769!
        Me.NR_QUANTIDADE_ULTIMA_NF.HeaderText = "Quantidade"
        Me.NR_QUANTIDADE_ULTIMA_NF.Name = "NR_QUANTIDADE_ULTIMA_NF"
        Me.NR_QUANTIDADE_ULTIMA_NF.Width = 75
        '
        'VL_UNITARIO_ULTIMA_NF
        '
        Me.VL_UNITARIO_ULTIMA_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_ULTIMA_NF.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO_ULTIMA_NF.DefaultCellStyle = DataGridViewCellStyle25
        Me.VL_UNITARIO_ULTIMA_NF.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO_ULTIMA_NF.Name = "VL_UNITARIO_ULTIMA_NF"
        Me.VL_UNITARIO_ULTIMA_NF.Width = 75
        '
        'DS_MATERIAL_ULTIMA_NF
        '
        Me.DS_MATERIAL_ULTIMA_NF.DataPropertyName = "DS_MATERIAL"
        Me.DS_MATERIAL_ULTIMA_NF.HeaderText = "DS_MATERIAL"
        Me.DS_MATERIAL_ULTIMA_NF.Name = "DS_MATERIAL_ULTIMA_NF"
        Me.DS_MATERIAL_ULTIMA_NF.Visible = False
        Me.DS_MATERIAL_ULTIMA_NF.Width = 101
        '
        'pnl_Dados_Esquerda
        '
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_DtEntrega)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Frete)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Carteira)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Forma_Pagamento)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Vendedor)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Tipo_Orcamento)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Cliente)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Status)
        Me.pnl_Dados_Esquerda.Controls.Add(Me.pnl_Lancamento_DtEmissao)
        Me.pnl_Dados_Esquerda.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Dados_Esquerda.Location = New System.Drawing.Point(0, 22)
        Me.pnl_Dados_Esquerda.Name = "pnl_Dados_Esquerda"
        Me.pnl_Dados_Esquerda.Size = New System.Drawing.Size(435, 218)
        Me.pnl_Dados_Esquerda.TabIndex = 4
        '
        'pnl_DtEntrega
        '
        Me.pnl_DtEntrega.Controls.Add(Me.lbl_Dav_Impresso_PDV)
        Me.pnl_DtEntrega.Controls.Add(Me.txt_DtEntrega)
        Me.pnl_DtEntrega.Controls.Add(Me.Label14)
        Me.pnl_DtEntrega.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_DtEntrega.Location = New System.Drawing.Point(0, 192)
        Me.pnl_DtEntrega.Name = "pnl_DtEntrega"
        Me.pnl_DtEntrega.Size = New System.Drawing.Size(435, 26)
        Me.pnl_DtEntrega.TabIndex = 9
        '
        'lbl_Dav_Impresso_PDV
        '
        Me.lbl_Dav_Impresso_PDV.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Dav_Impresso_PDV.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Dav_Impresso_PDV.Name = "lbl_Dav_Impresso_PDV"
        Me.lbl_Dav_Impresso_PDV.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Dav_Impresso_PDV.TabIndex = 46
        Me.lbl_Dav_Impresso_PDV.Text = "DAV IMPRESSO PDV"
        '
        'txt_DtEntrega
        '
        Me.txt_DtEntrega.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEntrega.Location = New System.Drawing.Point(123, 2)
        Me.txt_DtEntrega.Name = "txt_DtEntrega"
        Me.txt_DtEntrega.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEntrega.TabIndex = 45
        Me.txt_DtEntrega.Tag = ""
        Me.txt_DtEntrega.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(25, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(91, 13)
        Me.Label14.TabIndex = 47
        Me.Label14.Tag = ""
        Me.Label14.Text = "DATA ENTREGA"
        '
        'pnl_Frete
        '
        Me.pnl_Frete.Controls.Add(Me.txt_Frete)
        Me.pnl_Frete.Controls.Add(Me.Label10)
        Me.pnl_Frete.Controls.Add(Me.btn_Frete)
        Me.pnl_Frete.Controls.Add(Me.lbl_Frete)
        Me.pnl_Frete.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Frete.Location = New System.Drawing.Point(0, 168)
        Me.pnl_Frete.Name = "pnl_Frete"
        Me.pnl_Frete.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Frete.TabIndex = 8
        '
        'txt_Frete
        '
        Me.txt_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Frete.Location = New System.Drawing.Point(123, 2)
        Me.txt_Frete.Name = "txt_Frete"
        Me.txt_Frete.Size = New System.Drawing.Size(60, 21)
        Me.txt_Frete.TabIndex = 31
        Me.txt_Frete.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(76, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "FRETE"
        '
        'btn_Frete
        '
        Me.btn_Frete.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Frete.Location = New System.Drawing.Point(184, 1)
        Me.btn_Frete.Name = "btn_Frete"
        Me.btn_Frete.Size = New System.Drawing.Size(25, 23)
        Me.btn_Frete.TabIndex = 32
        Me.btn_Frete.TabStop = False
        Me.btn_Frete.Text = "..."
        Me.btn_Frete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Frete.UseVisualStyleBackColor = True
        '
        'lbl_Frete
        '
        Me.lbl_Frete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Frete.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Frete.Name = "lbl_Frete"
        Me.lbl_Frete.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Frete.TabIndex = 33
        Me.lbl_Frete.Text = "FRETE"
        '
        'pnl_Carteira
        '
        Me.pnl_Carteira.Controls.Add(Me.Label16)
        Me.pnl_Carteira.Controls.Add(Me.lbl_Carteira)
        Me.pnl_Carteira.Controls.Add(Me.btn_Carteira)
        Me.pnl_Carteira.Controls.Add(Me.txt_Carteira)
        Me.pnl_Carteira.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Carteira.Location = New System.Drawing.Point(0, 144)
        Me.pnl_Carteira.Name = "pnl_Carteira"
        Me.pnl_Carteira.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Carteira.TabIndex = 7
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(52, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 13)
        Me.Label16.TabIndex = 297
        Me.Label16.Tag = ""
        Me.Label16.Text = "CARTEIRA"
        '
        'lbl_Carteira
        '
        Me.lbl_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Carteira.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Carteira.Name = "lbl_Carteira"
        Me.lbl_Carteira.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Carteira.TabIndex = 293
        Me.lbl_Carteira.Tag = ""
        Me.lbl_Carteira.Text = "CARTEIRA"
        '
        'btn_Carteira
        '
        Me.btn_Carteira.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Carteira.Location = New System.Drawing.Point(184, 1)
        Me.btn_Carteira.Name = "btn_Carteira"
        Me.btn_Carteira.Size = New System.Drawing.Size(25, 23)
        Me.btn_Carteira.TabIndex = 295
        Me.btn_Carteira.TabStop = False
        Me.btn_Carteira.Tag = ""
        Me.btn_Carteira.Text = "..."
        Me.btn_Carteira.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Carteira.UseVisualStyleBackColor = True
        '
        'txt_Carteira
        '
        Me.txt_Carteira.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Carteira.Location = New System.Drawing.Point(123, 2)
        Me.txt_Carteira.Name = "txt_Carteira"
        Me.txt_Carteira.Size = New System.Drawing.Size(60, 21)
        Me.txt_Carteira.TabIndex = 294
        Me.txt_Carteira.Tag = ""
        Me.txt_Carteira.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Forma_Pagamento
        '
        Me.pnl_Forma_Pagamento.Controls.Add(Me.Label17)
        Me.pnl_Forma_Pagamento.Controls.Add(Me.txt_FrPagto)
        Me.pnl_Forma_Pagamento.Controls.Add(Me.lbl_FrPagto)
        Me.pnl_Forma_Pagamento.Controls.Add(Me.btn_FrPagto)
        Me.pnl_Forma_Pagamento.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Forma_Pagamento.Location = New System.Drawing.Point(0, 120)
        Me.pnl_Forma_Pagamento.Name = "pnl_Forma_Pagamento"
        Me.pnl_Forma_Pagamento.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Forma_Pagamento.TabIndex = 6
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(20, 5)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(96, 13)
        Me.Label17.TabIndex = 296
        Me.Label17.Tag = ""
        Me.Label17.Text = "FR. PAGAMENTO"
        '
        'txt_FrPagto
        '
        Me.txt_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_FrPagto.Location = New System.Drawing.Point(123, 2)
        Me.txt_FrPagto.Name = "txt_FrPagto"
        Me.txt_FrPagto.Size = New System.Drawing.Size(60, 21)
        Me.txt_FrPagto.TabIndex = 292
        Me.txt_FrPagto.Tag = ""
        Me.txt_FrPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_FrPagto
        '
        Me.lbl_FrPagto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FrPagto.Location = New System.Drawing.Point(212, 6)
        Me.lbl_FrPagto.Name = "lbl_FrPagto"
        Me.lbl_FrPagto.Size = New System.Drawing.Size(200, 13)
        Me.lbl_FrPagto.TabIndex = 294
        Me.lbl_FrPagto.Tag = ""
        Me.lbl_FrPagto.Text = "FORMA DE PAGAMENTO"
        '
        'btn_FrPagto
        '
        Me.btn_FrPagto.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FrPagto.Location = New System.Drawing.Point(184, 1)
        Me.btn_FrPagto.Name = "btn_FrPagto"
        Me.btn_FrPagto.Size = New System.Drawing.Size(25, 23)
        Me.btn_FrPagto.TabIndex = 293
        Me.btn_FrPagto.TabStop = False
        Me.btn_FrPagto.Tag = ""
        Me.btn_FrPagto.Text = "..."
        Me.btn_FrPagto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_FrPagto.UseVisualStyleBackColor = True
        '
        'pnl_Vendedor
        '
        Me.pnl_Vendedor.Controls.Add(Me.Label19)
        Me.pnl_Vendedor.Controls.Add(Me.btn_Vendedor)
        Me.pnl_Vendedor.Controls.Add(Me.lbl_Vendedor)
        Me.pnl_Vendedor.Controls.Add(Me.txt_Vendedor)
        Me.pnl_Vendedor.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Vendedor.Location = New System.Drawing.Point(0, 96)
        Me.pnl_Vendedor.Name = "pnl_Vendedor"
        Me.pnl_Vendedor.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Vendedor.TabIndex = 5
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(51, 7)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 13)
        Me.Label19.TabIndex = 295
        Me.Label19.Tag = ""
        Me.Label19.Text = "VENDEDOR"
        '
        'btn_Vendedor
        '
        Me.btn_Vendedor.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Vendedor.Location = New System.Drawing.Point(184, 1)
        Me.btn_Vendedor.Name = "btn_Vendedor"
        Me.btn_Vendedor.Size = New System.Drawing.Size(25, 23)
        Me.btn_Vendedor.TabIndex = 292
        Me.btn_Vendedor.Text = "..."
        Me.btn_Vendedor.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Vendedor.UseVisualStyleBackColor = True
        '
        'lbl_Vendedor
        '
        Me.lbl_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Vendedor.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Vendedor.Name = "lbl_Vendedor"
        Me.lbl_Vendedor.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Vendedor.TabIndex = 293
        Me.lbl_Vendedor.Text = "VENDEDOR"
        '
        'txt_Vendedor
        '
        Me.txt_Vendedor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Vendedor.Location = New System.Drawing.Point(123, 2)
        Me.txt_Vendedor.Name = "txt_Vendedor"
        Me.txt_Vendedor.Size = New System.Drawing.Size(60, 21)
        Me.txt_Vendedor.TabIndex = 291
        Me.txt_Vendedor.Tag = ""
        Me.txt_Vendedor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Tipo_Orcamento
        '
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.Label23)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.txt_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.lbl_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Controls.Add(Me.btn_Tipo_Orcamento)
        Me.pnl_Tipo_Orcamento.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Tipo_Orcamento.Location = New System.Drawing.Point(0, 72)
        Me.pnl_Tipo_Orcamento.Name = "pnl_Tipo_Orcamento"
        Me.pnl_Tipo_Orcamento.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Tipo_Orcamento.TabIndex = 4
        Me.pnl_Tipo_Orcamento.Tag = "tag_Tipo_Orcamento"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(18, 6)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(98, 13)
        Me.Label23.TabIndex = 294
        Me.Label23.Tag = "tag_Tipo_Orcamento"
        Me.Label23.Text = "TIPO ORÇAMENTO"
        '
        'txt_Tipo_Orcamento
        '
        Me.txt_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Tipo_Orcamento.Location = New System.Drawing.Point(123, 2)
        Me.txt_Tipo_Orcamento.Name = "txt_Tipo_Orcamento"
        Me.txt_Tipo_Orcamento.Size = New System.Drawing.Size(60, 21)
        Me.txt_Tipo_Orcamento.TabIndex = 290
        Me.txt_Tipo_Orcamento.Tag = "tag_Tipo_Orcamento"
        Me.txt_Tipo_Orcamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Tipo_Orcamento
        '
        Me.lbl_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Tipo_Orcamento.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Tipo_Orcamento.Name = "lbl_Tipo_Orcamento"
        Me.lbl_Tipo_Orcamento.Size = New System.Drawing.Size(198, 13)
        Me.lbl_Tipo_Orcamento.TabIndex = 292
        Me.lbl_Tipo_Orcamento.Text = "TIPO ORCAMENTO"
        '
        'btn_Tipo_Orcamento
        '
        Me.btn_Tipo_Orcamento.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Tipo_Orcamento.Location = New System.Drawing.Point(184, 1)
        Me.btn_Tipo_Orcamento.Name = "btn_Tipo_Orcamento"
        Me.btn_Tipo_Orcamento.Size = New System.Drawing.Size(25, 23)
        Me.btn_Tipo_Orcamento.TabIndex = 291
        Me.btn_Tipo_Orcamento.TabStop = False
        Me.btn_Tipo_Orcamento.Tag = "tag_Tipo_Orcamento"
        Me.btn_Tipo_Orcamento.Text = "..."
        Me.btn_Tipo_Orcamento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Tipo_Orcamento.UseVisualStyleBackColor = True
        '
        'pnl_Cliente
        '
        Me.pnl_Cliente.Controls.Add(Me.Label22)
        Me.pnl_Cliente.Controls.Add(Me.lbl_Cliente_Fantasia)
        Me.pnl_Cliente.Controls.Add(Me.lbl_Cliente_Nome)
        Me.pnl_Cliente.Controls.Add(Me.txt_Cliente)
        Me.pnl_Cliente.Controls.Add(Me.lbl_Cliente)
        Me.pnl_Cliente.Controls.Add(Me.btn_Cliente)
        Me.pnl_Cliente.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cliente.Location = New System.Drawing.Point(0, 48)
        Me.pnl_Cliente.Name = "pnl_Cliente"
        Me.pnl_Cliente.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Cliente.TabIndex = 3
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(65, 6)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(51, 13)
        Me.Label22.TabIndex = 276
        Me.Label22.Tag = ""
        Me.Label22.Text = "CLIENTE"
        '
        'lbl_Cliente_Fantasia
        '
        Me.lbl_Cliente_Fantasia.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente_Fantasia.Location = New System.Drawing.Point(381, 6)
        Me.lbl_Cliente_Fantasia.Name = "lbl_Cliente_Fantasia"
        Me.lbl_Cliente_Fantasia.Size = New System.Drawing.Size(19, 13)
        Me.lbl_Cliente_Fantasia.TabIndex = 275
        Me.lbl_Cliente_Fantasia.Text = "CLIENTE FANTASIA"
        Me.lbl_Cliente_Fantasia.Visible = False
        '
        'lbl_Cliente_Nome
        '
        Me.lbl_Cliente_Nome.AutoSize = True
        Me.lbl_Cliente_Nome.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente_Nome.Location = New System.Drawing.Point(281, 6)
        Me.lbl_Cliente_Nome.Name = "lbl_Cliente_Nome"
        Me.lbl_Cliente_Nome.Size = New System.Drawing.Size(85, 13)
        Me.lbl_Cliente_Nome.TabIndex = 274
        Me.lbl_Cliente_Nome.Text = "CLIENTE NOME"
        Me.lbl_Cliente_Nome.Visible = False
        '
        'txt_Cliente
        '
        Me.txt_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cliente.Location = New System.Drawing.Point(123, 2)
        Me.txt_Cliente.Name = "txt_Cliente"
        Me.txt_Cliente.Size = New System.Drawing.Size(60, 21)
        Me.txt_Cliente.TabIndex = 270
        Me.txt_Cliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Cliente
        '
        Me.lbl_Cliente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cliente.Location = New System.Drawing.Point(212, 6)
        Me.lbl_Cliente.Name = "lbl_Cliente"
        Me.lbl_Cliente.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Cliente.TabIndex = 272
        Me.lbl_Cliente.Text = "CLIENTE"
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cliente.Location = New System.Drawing.Point(184, 1)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(25, 23)
        Me.btn_Cliente.TabIndex = 271
        Me.btn_Cliente.TabStop = False
        Me.btn_Cliente.Text = "..."
        Me.btn_Cliente.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Cliente.UseVisualStyleBackColor = True
        '
        'pnl_Status
        '
        Me.pnl_Status.Controls.Add(Me.lbl_Status)
        Me.pnl_Status.Controls.Add(Me.Label24)
        Me.pnl_Status.Controls.Add(Me.lbl_Cod)
        Me.pnl_Status.Controls.Add(Me.ed_Status)
        Me.pnl_Status.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Status.Location = New System.Drawing.Point(0, 24)
        Me.pnl_Status.Name = "pnl_Status"
        Me.pnl_Status.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Status.TabIndex = 2
        '
        'lbl_Status
        '
        Me.lbl_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Status.Location = New System.Drawing.Point(186, 6)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(200, 13)
        Me.lbl_Status.TabIndex = 232
        Me.lbl_Status.Text = "STATUS"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(65, 6)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 13)
        Me.Label24.TabIndex = 234
        Me.Label24.Text = "STATUS"
        '
        'lbl_Cod
        '
        Me.lbl_Cod.AutoSize = True
        Me.lbl_Cod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Cod.Location = New System.Drawing.Point(387, 7)
        Me.lbl_Cod.Name = "lbl_Cod"
        Me.lbl_Cod.Size = New System.Drawing.Size(42, 13)
        Me.lbl_Cod.TabIndex = 7
        Me.lbl_Cod.Text = "00000"
        Me.lbl_Cod.Visible = False
        '
        'ed_Status
        '
        Me.ed_Status.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ed_Status.Location = New System.Drawing.Point(123, 2)
        Me.ed_Status.Name = "ed_Status"
        Me.ed_Status.Size = New System.Drawing.Size(60, 21)
        Me.ed_Status.TabIndex = 233
        Me.ed_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Lancamento_DtEmissao
        '
        Me.pnl_Lancamento_DtEmissao.Controls.Add(Me.pnl_DtEmissao)
        Me.pnl_Lancamento_DtEmissao.Controls.Add(Me.pnl_Lancamento)
        Me.pnl_Lancamento_DtEmissao.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Lancamento_DtEmissao.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Lancamento_DtEmissao.Name = "pnl_Lancamento_DtEmissao"
        Me.pnl_Lancamento_DtEmissao.Size = New System.Drawing.Size(435, 24)
        Me.pnl_Lancamento_DtEmissao.TabIndex = 1
        '
        'pnl_DtEmissao
        '
        Me.pnl_DtEmissao.Controls.Add(Me.Label15)
        Me.pnl_DtEmissao.Controls.Add(Me.txt_DtEmissao)
        Me.pnl_DtEmissao.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_DtEmissao.Location = New System.Drawing.Point(229, 0)
        Me.pnl_DtEmissao.Name = "pnl_DtEmissao"
        Me.pnl_DtEmissao.Size = New System.Drawing.Size(221, 24)
        Me.pnl_DtEmissao.TabIndex = 12
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(19, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(92, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "DATA EMISSÃO"
        '
        'txt_DtEmissao
        '
        Me.txt_DtEmissao.Enabled = False
        Me.txt_DtEmissao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtEmissao.Location = New System.Drawing.Point(117, 2)
        Me.txt_DtEmissao.Name = "txt_DtEmissao"
        Me.txt_DtEmissao.Size = New System.Drawing.Size(85, 21)
        Me.txt_DtEmissao.TabIndex = 6
        Me.txt_DtEmissao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnl_Lancamento
        '
        Me.pnl_Lancamento.Controls.Add(Me.txt_Codigo)
        Me.pnl_Lancamento.Controls.Add(Me.Label1)
        Me.pnl_Lancamento.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Lancamento.Location = New System.Drawing.Point(0, 0)
    End Sub

End Class
