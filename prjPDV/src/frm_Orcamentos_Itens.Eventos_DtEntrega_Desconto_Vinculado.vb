' Event handlers and helpers for the quote-items form. They validate the delivery date, lock or
' unlock the manual discount boxes, and show quantity, tax, product and discount totals for a
' quote. Those totals are summed per quote, optionally for one item, from SEL_ORCAMENTOS_ITENS.
' Each handler sends exceptions to Trata_Erros with the failing method's name appended.
Imports System.ComponentModel

Partial Public Class frm_Orcamentos_Itens
  Inherits System.Windows.Forms.Form

  Private Sub txt_DtEntrega_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_DtEntrega.Validating
    Try
      If Trim(txt_DtEntrega.Text) <> "" Then
        ' A False result from Format_Data cancels validation, so focus stays on the date box until
        ' it holds an accepted value.
        If Not CBool(Format_Data(txt_DtEntrega, txt_DtEntrega.Text)) Then
          e.Cancel = True
          Exit Sub
        End If
      Else
        ' An empty date is accepted without cancelling, and an empty message is passed to
        ' Provider_Erro for this box.
        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "")
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Detalhamento_Informacoes_Adicionais_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Detalhamento_Informacoes_Adicionais.Click
  End Sub

  Private Sub Usar_Desconto_Vinculado_Forma_Pagamento()
    Try
      ' When the flag is set, manual percent and value discounts are locked and reset to "0,00",
      ' in the comma-decimal text used by these boxes.
      If X_Usa_Desconto_Valor = True Then
        txt_PrDesconto.Enabled = False
        txt_VlDesconto.Enabled = False
        txt_PrDesconto.Text = "0,00"
        txt_VlDesconto.Text = "0,00"
      Else
        txt_PrDesconto.Enabled = True
        txt_VlDesconto.Enabled = True
      End If
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
    End Try
  End Sub

  Public Sub Carrega_Valores_Item(ByVal Cd_Item As String)
    Dim Rst_DadosTemp As New ADODB.Recordset
    Dim X_Sql As String = ""
    Dim X_Filtro As String = ""

    Try
      ' DoEvents lets the status text paint before the query blocks the UI thread.
      st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
      Application.DoEvents()
      ' An empty code totals the whole quote, while "12" adds " AND (CD_ITEM = 12) ". A
      ' non-numeric code makes CLng throw, which goes to the Catch.
      If Trim(Cd_Item) <> "" Then
        X_Filtro = " AND (CD_ITEM = " & CLng(Cd_Item) & ") "
      End If

      With Rst_DadosTemp
        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        .ActiveConnection = CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' HAVING COUNT(*) > 0 makes the query return no row, rather than a row of NULL sums, when
        ' nothing matches. The RecordCount check below relies on this.
        X_Sql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, " & _
                        "SUM(ISNULL(VL_PIS,0)) AS VL_PIS, " & _
                        "SUM(ISNULL(VL_COFINS,0)) AS VL_COFINS, " & _
                        "SUM(ISNULL(VL_TOTAL,0)) AS VL_PRODUTOS, " & _
                        "SUM(ISNULL(VL_BASE_ICMS,0)) AS VL_BASE_ICMS, " & _
                        "SUM(ISNULL(VL_BASE_ICMS_SUBST,0)) AS VL_BASE_ICMS_SUBST, " & _
                        "SUM(ISNULL(VL_ICMS,0)) AS VL_ICMS, " & _
                        "SUM(ISNULL(VL_IPI,0)) AS VL_IPI, " & _
                        "SUM(ISNULL(VL_ICMS_SUBST,0))  AS VL_ICMS_SUBST, " & _
                        "SUM(ISNULL(VL_DESCONTO,0)) AS VL_DESCONTO " & _
                "FROM DBO.SEL_ORCAMENTOS_ITENS " & _
                "WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ")" & X_Filtro & " HAVING COUNT(*) > 0"
        .Open(X_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        X_Sql = String.Empty

        ' The single row of sums fills the fields. With no rows, the total boxes keep their
        ' previous text.
        If .RecordCount > 0 Then
          ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
          ed_TotalVl_ICMS.Text = .Fields("VL_ICMS").Value
          ed_TotalVl_ICMSSubst.Text = .Fields("VL_ICMS_SUBST").Value
          ed_TotalVl_IPI.Text = .Fields("Vl_IPI").Value
          ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
          ed_TotalVl_Desconto.Text = .Fields("VL_DESCONTO").Value
          ' Net total is products minus discount, so 150.00 and 15.00 give 135.00.
          ed_VlTotal_Liquido.Text = CDbl(.Fields("VL_PRODUTOS").Value) - CDbl(.Fields("VL_DESCONTO").Value)
        End If

      End With
      Rst_DadosTemp.Close()
      Rst_DadosTemp = Nothing
      ' Formata_Campos runs only after the total boxes have been filled.
      Formata_Campos()

    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
    End Try
  End Sub

  Private Sub btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Click
  End Sub

  Private Sub btn_Excluir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click

    Try
      ' Busca_Descricao_Tecla supplies the key name for Variaveis.Cd_Excluir, and braces make
      ' SendKeys press it, so the button behaves like that shortcut key.
      SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Excluir) & "}")
    Catch Ex As Exception
      Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
    End Try
  End Sub

End Class
