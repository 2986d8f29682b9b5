' Runs whichever export routines are ticked in a checked list and then highlights the tree view
' entries that start with a generated-file marker. A second handler ticks or unticks every entry
' of a different checked list, the accounting-entry origins, to match a select-all checkbox.
Partial Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

   Private Sub btn_Executar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Executar.Click

      ' Clearing first means the highlight pass below only sees nodes added during this run.
      TreeView.Nodes.Clear()

      ' Each ticked position maps to one routine, so reordering list items changes what runs;
      ' positions above 9 run nothing.
      For f As Integer = 0 To ckd_Opcoes.Items.Count - 1
         If ckd_Opcoes.GetItemChecked(f) Then


            If f = 0 Then
               Me.IntegrarLancamentosContabeis
            End If

            If f = 1 Then
               Me.Gerar_Arquivo_Entradas
            End If

            If f = 2 Then
               Me.Gerar_Arquivo_Saidas()
            End If

            If f = 3 Then
               Me.Gerar_Arquivo_Saidas_Cupom_Fiscal()
            End If

            If f = 4 Then
               Me.Gerar_Arquivo_Saidas_Cupom_Fiscal_J_K()
            End If

            If f = 5 Then
               Me.Gerar_Arquivo_Plano_Contas
            End If

            If f = 6 Then
               Me.Gerar_Arquivo_Lancamentos_CTB_Despesas_Compras
            End If

            If f = 7 Then
               Me.Gerar_Contas_Ctb_Gerenciador_Empresa()
            End If

            If f = 8 Then
               Me.Gerar_Arquivo_Lancamentos_CTB_Tab_Ctb()
            End If

            If f = 9 Then
               Me.Gerar_Arquivo_Saidas_Conhecimento_Frete
            End If

         End If
      Next

      ' Only top-level nodes are checked; shorter text makes Mid return the whole text, which
      ' cannot match.
      For f As Integer = 0 To TreeView.Nodes.Count - 1
         If Mid(TreeView.Nodes(f).Text, 1, 16) = "Arquivo Gerado: " Then
            TreeView.Nodes(f).BackColor = Color.Lavender
         End If
      Next

   End Sub

   Private Sub ckd_SelecionarTodas_Click(sender As System.Object, e As System.EventArgs) Handles ckb_Selecionar_Todos.Click
      'Marca Todos os itens da checklist
      Dim i As Integer
      For i = 0 To Me.ckd_Origem_Lcto_Contabil.Items.Count - 1
         ' The checkbox state after the click decides whether every item is ticked or unticked.
         If ckb_Selecionar_Todos.Checked Then
            Me.ckd_Origem_Lcto_Contabil.SetItemChecked(i, True)
         Else
            Me.ckd_Origem_Lcto_Contabil.SetItemChecked(i, False)
         End If
      Next i
    End Sub

End Class
