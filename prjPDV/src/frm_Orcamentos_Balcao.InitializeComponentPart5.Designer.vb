Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()

        Dim DataGridViewCellStyle618 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle619 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle620 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle621 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle622 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle623 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle624 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle625 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PR_DESCONTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_DESCONTO.DataPropertyName = "PR_DESCONTO"
        DataGridViewCellStyle618.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle618.Format = "N2"
        DataGridViewCellStyle618.NullValue = "0"
        Me.PR_DESCONTO.DefaultCellStyle = DataGridViewCellStyle618
        Me.PR_DESCONTO.HeaderText = "Desc.(%)"
        Me.PR_DESCONTO.Name = "PR_DESCONTO"
        Me.PR_DESCONTO.ReadOnly = True
        Me.PR_DESCONTO.Width = 70
        '
        'PR_ACRESCIMO
        '
        Me.PR_ACRESCIMO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_ACRESCIMO.DataPropertyName = "PR_ACRESCIMO"
        Me.PR_ACRESCIMO.HeaderText = "Acresc.(%)"
        Me.PR_ACRESCIMO.Name = "PR_ACRESCIMO"
        Me.PR_ACRESCIMO.Width = 70
        '
        'VL_UNITARIO
        '
        Me.VL_UNITARIO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO.DataPropertyName = "VL_UNITARIO"
        DataGridViewCellStyle619.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_UNITARIO.DefaultCellStyle = DataGridViewCellStyle619
        Me.VL_UNITARIO.HeaderText = "Vl. Unitário"
        Me.VL_UNITARIO.Name = "VL_UNITARIO"
        Me.VL_UNITARIO.ReadOnly = True
        Me.VL_UNITARIO.Width = 70
        '
        'VL_CUSTO_FINAL
        '
        Me.VL_CUSTO_FINAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_CUSTO_FINAL.DataPropertyName = "VL_CUSTO_FINAL"
        DataGridViewCellStyle620.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle620.Format = "N4"
        DataGridViewCellStyle620.NullValue = Nothing
        Me.VL_CUSTO_FINAL.DefaultCellStyle = DataGridViewCellStyle620
        Me.VL_CUSTO_FINAL.HeaderText = "Vl. Custo Final"
        Me.VL_CUSTO_FINAL.Name = "VL_CUSTO_FINAL"
        Me.VL_CUSTO_FINAL.ReadOnly = True
        '
        'VL_UNITARIO_LIQUIDO
        '
        Me.VL_UNITARIO_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_UNITARIO_LIQUIDO.DataPropertyName = "VL_UNITARIO_LIQUIDO"
        DataGridViewCellStyle621.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle621.Format = "N2"
        DataGridViewCellStyle621.NullValue = "0"
        Me.VL_UNITARIO_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle621
        Me.VL_UNITARIO_LIQUIDO.HeaderText = "Vl. Unit. Liq."
        Me.VL_UNITARIO_LIQUIDO.Name = "VL_UNITARIO_LIQUIDO"
        Me.VL_UNITARIO_LIQUIDO.ReadOnly = True
        Me.VL_UNITARIO_LIQUIDO.Width = 75
        '
        'VL_TOTAL
        '
        Me.VL_TOTAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL.DataPropertyName = "VL_TOTAL"
        DataGridViewCellStyle622.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.VL_TOTAL.DefaultCellStyle = DataGridViewCellStyle622
        Me.VL_TOTAL.HeaderText = "Vl. Total"
        Me.VL_TOTAL.Name = "VL_TOTAL"
        Me.VL_TOTAL.ReadOnly = True
        '
        'VL_TOTAL_LIQUIDO
        '
        Me.VL_TOTAL_LIQUIDO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_TOTAL_LIQUIDO.DataPropertyName = "VL_TOTAL_LIQUIDO"
        DataGridViewCellStyle623.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle623.Format = "N2"
        DataGridViewCellStyle623.NullValue = "0"
        Me.VL_TOTAL_LIQUIDO.DefaultCellStyle = DataGridViewCellStyle623
        Me.VL_TOTAL_LIQUIDO.HeaderText = "Vl. Total Líq."
        Me.VL_TOTAL_LIQUIDO.Name = "VL_TOTAL_LIQUIDO"
        '
        'VL_MARGEM_CALCULADA
        '
        Me.VL_MARGEM_CALCULADA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.VL_MARGEM_CALCULADA.DataPropertyName = "VL_MARGEM_CALCULADA"
        DataGridViewCellStyle624.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle624.Format = "N2"
        DataGridViewCellStyle624.NullValue = "0"
        Me.VL_MARGEM_CALCULADA.DefaultCellStyle = DataGridViewCellStyle624
        Me.VL_MARGEM_CALCULADA.HeaderText = "Valor Margem"
        Me.VL_MARGEM_CALCULADA.Name = "VL_MARGEM_CALCULADA"
        Me.VL_MARGEM_CALCULADA.ReadOnly = True
        '
        'PR_MARGEM_CALCULADA
        '
        Me.PR_MARGEM_CALCULADA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.PR_MARGEM_CALCULADA.DataPropertyName = "PR_MARGEM_CALCULADA"
        DataGridViewCellStyle625.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle625.Format = "N2"
        DataGridViewCellStyle625.NullValue = "0"
        Me.PR_MARGEM_CALCULADA.DefaultCellStyle = DataGridViewCellStyle625
        Me.PR_MARGEM_CALCULADA.HeaderText = "% Margem"
        Me.PR_MARGEM_CALCULADA.Name = "PR_MARGEM_CALCULADA"
        Me.PR_MARGEM_CALCULADA.ReadOnly = True
        Me.PR_MARGEM_CALCULADA.Width = 70
        '
        'DS_LOGIN_AUTORIZOU_DESCONTO
        '
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.DataPropertyName = "DS_LOGIN_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.HeaderText = "Usuário Aut."
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.Name = "DS_LOGIN_AUTORIZOU_DESCONTO"
        Me.DS_LOGIN_AUTORIZOU_DESCONTO.ReadOnly = True
        '
        'BTN_EXCLUIR_PRODUTO
        '
        Me.BTN_EXCLUIR_PRODUTO.DataPropertyName = "X_EXCLUIR_PRODUTO"
        Me.BTN_EXCLUIR_PRODUTO.HeaderText = "                               "
        Me.BTN_EXCLUIR_PRODUTO.Name = "BTN_EXCLUIR_PRODUTO"
        Me.BTN_EXCLUIR_PRODUTO.Width = 106
        '
        'X_PROMOCAO
        '
        Me.X_PROMOCAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_PROMOCAO.DataPropertyName = "X_PROMOCAO"
        Me.X_PROMOCAO.HeaderText = "X_PROMOCAO"
        Me.X_PROMOCAO.Name = "X_PROMOCAO"
        Me.X_PROMOCAO.Visible = False
        '
        'CD_ID
        '
        Me.CD_ID.DataPropertyName = "CD_ID"
        Me.CD_ID.HeaderText = "CD_ID"
        Me.CD_ID.Name = "CD_ID"
        Me.CD_ID.Visible = False
        Me.CD_ID.Width = 63
        '
        'X_ITEM_CANCELADO
        '
        Me.X_ITEM_CANCELADO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.X_ITEM_CANCELADO.DataPropertyName = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.HeaderText = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.Name = "X_ITEM_CANCELADO"
        Me.X_ITEM_CANCELADO.Visible = False
        '
        'frm_Orcamentos_Balcao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1444, 741)
        Me.Controls.Add(Me.dgv_Detalhamento)
        Me.Controls.Add(Me.pnl_Principal_Item)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Orcamentos_Balcao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "1"
        Me.Text = "Emissão de Orçamentos - Simplificado "
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnl_Media_Valores.ResumeLayout(False)
        Me.pnl_Media_Valores.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Principal.PerformLayout()
        Me.pnl_Dados_Direita.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnl_Obs.ResumeLayout(False)
        Me.pnl_Obs.PerformLayout()
        Me.pnl_Tabela_Preco.ResumeLayout(False)
        Me.pnl_Tabela_Preco.PerformLayout()
        Me.pnl_Volume_PesoL_PesoB.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnl_VlFrete_Impostos_Validade.ResumeLayout(False)
        Me.pnl_Impostos.ResumeLayout(False)
        Me.pnl_Impostos.PerformLayout()
        Me.pnl_VlOutros.ResumeLayout(False)
        Me.pnl_VlOutros.PerformLayout()
        Me.pnl_VlFrete.ResumeLayout(False)
        Me.pnl_VlFrete.PerformLayout()
        Me.pnl_VlOutros_VlDesconto_PrDesconto.ResumeLayout(False)
        Me.pnl_Validade.ResumeLayout(False)
        Me.pnl_Validade.PerformLayout()
        Me.pnl_PrDesconto.ResumeLayout(False)
        Me.pnl_PrDesconto.PerformLayout()
        Me.pnl_VlDesconto.ResumeLayout(False)
        Me.pnl_VlDesconto.PerformLayout()
        Me.pnl_Obra.ResumeLayout(False)
        Me.pnl_Obra.PerformLayout()
        Me.pnl_Indicador_Venda.ResumeLayout(False)
        Me.pnl_Indicador_Venda.PerformLayout()
        Me.pnl_Transportador_TipoAutorizacao.ResumeLayout(False)
        Me.pnl_TipoAutorizacao.ResumeLayout(False)
        Me.pnl_Transportador.ResumeLayout(False)
        Me.pnl_Transportador.PerformLayout()
        Me.pnl_Situacao_Vencimento.ResumeLayout(False)
        Me.pnl_Vencimento.ResumeLayout(False)
        Me.pnl_Vencimento.PerformLayout()
        Me.pnl_Situacao.ResumeLayout(False)
        Me.pnl_Situacao.PerformLayout()
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_UltimosPedidos.ResumeLayout(False)
        CType(Me.dgv_Ultimos_Orcamentos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tb_ContasReceber.ResumeLayout(False)
        CType(Me.dgv_Contas_AReceber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Credito.ResumeLayout(False)
        Me.tab_Credito.PerformLayout()
        CType(Me.dgv_Historico_Alteracoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Observacoes.ResumeLayout(False)
        Me.tab_Observacoes.PerformLayout()
        Me.tab_Pedidos_Cliente.ResumeLayout(False)
        CType(Me.dgv_Orcamentos_Clientes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv_Pedidos_Itens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tab_Ultimas_NF.ResumeLayout(False)
        CType(Me.dgv_UltimaVenda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Dados_Esquerda.ResumeLayout(False)
        Me.pnl_DtEntrega.ResumeLayout(False)
        Me.pnl_DtEntrega.PerformLayout()
        Me.pnl_Frete.ResumeLayout(False)
        Me.pnl_Frete.PerformLayout()
        Me.pnl_Carteira.ResumeLayout(False)
        Me.pnl_Carteira.PerformLayout()
        Me.pnl_Forma_Pagamento.ResumeLayout(False)
        Me.pnl_Forma_Pagamento.PerformLayout()
        Me.pnl_Vendedor.ResumeLayout(False)
        Me.pnl_Vendedor.PerformLayout()
        Me.pnl_Tipo_Orcamento.ResumeLayout(False)
        Me.pnl_Tipo_Orcamento.PerformLayout()
        Me.pnl_Cliente.ResumeLayout(False)
        Me.pnl_Cliente.PerformLayout()
        Me.pnl_Status.ResumeLayout(False)
        Me.pnl_Status.PerformLayout()
        Me.pnl_Lancamento_DtEmissao.ResumeLayout(False)
        Me.pnl_DtEmissao.ResumeLayout(False)
        Me.pnl_DtEmissao.PerformLayout()
        Me.pnl_Lancamento.ResumeLayout(False)
        Me.pnl_Lancamento.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.pnl_Principal_Item.ResumeLayout(False)
        Me.pnl_Dados_Item_Direita.ResumeLayout(False)
        Me.pnl_Dimensoes.ResumeLayout(False)
        Me.pnl_Dimensoes.PerformLayout()
        Me.pnl_Tabela_Preco_Item.ResumeLayout(False)
        Me.pnl_Tabela_Preco_Item.PerformLayout()
        Me.pnl_VlDescontoItem_PrComissaoItem_Dimensoes.ResumeLayout(False)
        Me.pnl_PrComissao_Item.ResumeLayout(False)
        Me.pnl_PrComissao_Item.PerformLayout()
        Me.pnl_VlCusto_Item.ResumeLayout(False)
        Me.pnl_VlCusto_Item.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.pnl_VlDesconto_PrDesconto_Item.ResumeLayout(False)
        Me.pnl_Item.ResumeLayout(False)
        Me.pnl_Item.PerformLayout()
        Me.pnl_VlTotal_Item.ResumeLayout(False)
        Me.pnl_VlTotal_Item.PerformLayout()
        Me.pnl_PrDesconto_Item.ResumeLayout(False)
        Me.pnl_PrDesconto_Item.PerformLayout()
        Me.pnl_VlDesconto_Item.ResumeLayout(False)
        Me.pnl_VlDesconto_Item.PerformLayout()
        Me.pnl_Un_Estoque_Motivo_Preco.ResumeLayout(False)
        Me.pnl_Motivo.ResumeLayout(False)
        Me.pnl_Motivo.PerformLayout()
        Me.pnl_Unidade_Estoque_DescontoCascata.ResumeLayout(False)
        Me.pnl_Unidade_Estoque_DescontoCascata.PerformLayout()
        Me.pnl_Dados_Esquerda_Itens.ResumeLayout(False)
        Me.pnl_TipoEmbalagem_Item.ResumeLayout(False)
        Me.pnl_TipoEmbalagem_Item.PerformLayout()
        Me.pnl_Quantidade_VlUnitario_Item.ResumeLayout(False)
        Me.pnl_VlUnitario.ResumeLayout(False)
        Me.pnl_VlUnitario.PerformLayout()
        Me.pnl_Quantidade_Item.ResumeLayout(False)
        Me.pnl_Quantidade_Item.PerformLayout()
        Me.pnl_Produto_Item.ResumeLayout(False)
        Me.pnl_Produto_Item.PerformLayout()
        CType(Me.dgv_Detalhamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
