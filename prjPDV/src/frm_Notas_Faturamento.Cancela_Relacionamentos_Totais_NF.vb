' Cascades a cancellation from one invoice to its linked sales order, quote and service order, and
' offers helpers the invoice form uses around its totals and header fields. The cancellation reads
' the invoice's three link columns and follows each link both ways, the same pattern as
' Atualiza_Relacionamentos but with cancel statuses. Carrega_Totais_NF fills the total fields from
' an aggregate query, and Verifica_Itens later reads two of those fields to decide whether the
' invoice is empty. Verif_Duplicidade and Get_Cotacao_Moeda validate the header fields, then run a
' lookup that can load another invoice or fill in the exchange rate.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub Cancela_Relacionamentos(Cod_Lancamento As String, Origem As Long)
        Try
            Dim Tb_Aux As New ADODB.Recordset
            Dim X_Sql As String = ""

            With Tb_Aux
                .ActiveConnection = CnBanco
                ' 3 is the ADO client-side cursor, so RecordCount below gives the real row count
                ' instead of -1.
                .CursorLocation = 3
            End With

            ' Val never throws: it reads leading digits, so "0042" becomes 42, "42abc" becomes 42
            ' and text with no leading digits becomes 0, which simply matches no invoice.
            X_Sql = "SELECT CD_PEDIDO, CD_ORCAMENTO, CD_ORDEM_SERVICO" & _
                    " FROM DBO.TBL_NOTAS_FATURAMENTO" & _
                    " WHERE (CD_LANCAMENTO = " & Val(Cod_Lancamento) & ")"
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Aux, X_Sql)

            X_Sql = String.Empty

            ' Only the first invoice row is read; with no row nothing is changed and the recordset
            ' is just closed.
            If Tb_Aux.RecordCount > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Status de Cancelamento de Pedidos."
                System.Windows.Forms.Application.DoEvents()

                ' The order cancel status comes from the global status table row flagged X_PERDIDO
                ' = 1 and is used only when the lookup returns numeric text.
                Dim x_Status_Perdido As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "X_PERDIDO = 1", "", "", False)
                Dim x_Cd_Ped = ""
                Dim x_Cd_Orc = ""
                Dim x_Cd_Os = ""

                'Caso Esteja Vinculado Com um Pedido, Atualiza o Status Para Cancelado 
                If IsNumeric(Tb_Aux.Fields("CD_PEDIDO").Value) Then

                    ' When there is no usable cancel status the order is left unchanged and the
                    ' user is warned, but the linked quote and service order below are still
                    ' cancelled.
                    If IsNumeric(x_Status_Perdido) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Pedido: " & Tb_Aux.Fields("CD_PEDIDO").Value
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & x_Status_Perdido & " WHERE CD_PEDIDO = " & Tb_Aux.Fields("CD_PEDIDO").Value)
                    Else
                        MsgBox("O Pedido Nr.: " & Tb_Aux.Fields("CD_PEDIDO").Value & " não pode ser Cancelado!" & vbNewLine & "Não Existe Status de Cancelamento de Pedidos!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado Pedido: " & Tb_Aux.Fields("CD_PEDIDO").Value & "."

                    System.Windows.Forms.Application.DoEvents()
                    x_Cd_Orc = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_ORCAMENTO", "TBL_PEDIDOS", "CD_PEDIDO = " & Tb_Aux.Fields("CD_PEDIDO").Value, "", "", False)

                    If IsNumeric(x_Cd_Orc) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & x_Cd_Orc
                        System.Windows.Forms.Application.DoEvents()

                        ' Quotes and service orders get the fixed status 4 here, where
                        ' Atualiza_Relacionamentos gives them 2; a GravarMD5 call with the same
                        ' key filter follows each such update, while order updates never make that
                        ' call.
                        CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4 WHERE CD_ORCAMENTO = " & x_Cd_Orc)
                        Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", (x_Cd_Orc)), "TBL_ORCAMENTOS", "")

                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado Pedido: " & Tb_Aux.Fields("CD_PEDIDO").Value & "."

                    System.Windows.Forms.Application.DoEvents()
                    x_Cd_Os = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_ORDEM_SERVICO", "TBL_PEDIDOS", "CD_PEDIDO = " & Tb_Aux.Fields("CD_PEDIDO").Value, "", "", False)
                    If IsNumeric(x_Cd_Os) Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & x_Cd_Os
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4 WHERE CD_ORDEM = " & x_Cd_Os)
                        Call GravarMD5(String.Format("CD_ORDEM = {0}", (x_Cd_Os)), "TBL_ORDEM_SERVICO", "")

                    End If

                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                System.Windows.Forms.Application.DoEvents()

                'Caso Esteja Vinculado Com um Orçamento, Atualiza o Status Para Cancelado 
                If IsNumeric(Tb_Aux.Fields("CD_ORCAMENTO").Value) Then

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & Tb_Aux.Fields("CD_ORCAMENTO").Value
                    System.Windows.Forms.Application.DoEvents()

                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4 WHERE CD_ORCAMENTO = " & Tb_Aux.Fields("CD_ORCAMENTO").Value)
                    Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", (Tb_Aux.Fields("CD_ORCAMENTO").Value)), "TBL_ORCAMENTOS", "")

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Pedido Vinculado Orçamento: " & Tb_Aux.Fields("CD_ORCAMENTO").Value & "."

                    System.Windows.Forms.Application.DoEvents()
                    x_Cd_Ped = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_PEDIDO", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Tb_Aux.Fields("CD_ORCAMENTO").Value, "", "", False)

                    ' An order reached through the quote is skipped silently when no cancel status
                    ' exists, unlike the invoice's own order, which shows a message.
                    If IsNumeric(x_Cd_Ped) AndAlso IsNumeric(x_Status_Perdido) Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & x_Cd_Ped
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & x_Status_Perdido & " WHERE CD_PEDIDO = " & x_Cd_Ped)

                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado Orçamento: " & Tb_Aux.Fields("CD_ORCAMENTO").Value & "."

                    System.Windows.Forms.Application.DoEvents()
                    x_Cd_Os = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_ORDEM_SERVICO", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Tb_Aux.Fields("CD_ORCAMENTO").Value, "", "", False)
                    If IsNumeric(x_Cd_Os) Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & x_Cd_Os
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4 WHERE CD_ORDEM = " & x_Cd_Os)
                        Call GravarMD5(String.Format("CD_ORDEM = {0}", (x_Cd_Os)), "TBL_ORDEM_SERVICO", "")
                    End If


                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado."
                System.Windows.Forms.Application.DoEvents()

                'Caso Esteja Vinculado Com uma Ordem de Serviço, Atualiza o Status Para Cancelado 
                If IsNumeric(Tb_Aux.Fields("CD_ORDEM_SERVICO").Value) Then

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & Tb_Aux.Fields("CD_ORDEM_SERVICO").Value
                    System.Windows.Forms.Application.DoEvents()

                    CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 4 WHERE CD_ORDEM = " & Tb_Aux.Fields("CD_ORDEM_SERVICO").Value)
                    Call GravarMD5(String.Format("CD_ORDEM = {0}", (Tb_Aux.Fields("CD_ORDEM_SERVICO").Value)), "TBL_ORDEM_SERVICO", "")

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado OS: " & Tb_Aux.Fields("CD_ORDEM_SERVICO").Value & "."

                    System.Windows.Forms.Application.DoEvents()
                    x_Cd_Orc = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_ORCAMENTO", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & Tb_Aux.Fields("CD_ORDEM_SERVICO").Value, "", "", False)

                    If IsNumeric(x_Cd_Orc) Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & x_Cd_Orc
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4 WHERE CD_ORCAMENTO = " & x_Cd_Orc)
                        Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", (x_Cd_Orc)), "TBL_ORCAMENTOS", "")
                    End If

                End If

            End If
            Tb_Aux.Close()
            Tb_Aux = Nothing

        Catch Ex As Exception
            ' Unlike Atualiza_Relacionamentos, no transaction is cancelled here; the error is only
            ' passed to Trata_Erros.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the chosen total is zero or negative, so the invoice counts as having
    ''' nothing to bill: the product total by default, or the full invoice total when
    ''' X_Validar_Total is set.
    ''' </summary>
    Private Function Verifica_Itens(Optional X_Validar_Total As Boolean = False) As Boolean
        ' Nothing sets the Boolean result to False, and that is what the function returns if CDbl
        ' below throws, for example on an empty text box.
        Verifica_Itens = Nothing

        Try
            Dim X_Vl_Verificar As String = ""

            If X_Validar_Total Then
                X_Vl_Verificar = ed_VlTotalNF.Text
            Else
                X_Vl_Verificar = ed_VlProdutos.Text
            End If

            ' CDbl parses with the current culture, so the text must be in the same number format
            ' that Formata_Campos writes.
            If CDbl(X_Vl_Verificar) <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function


    Private Sub Carrega_Totais_NF()
        Try
            Dim X_sql As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais da Nota Fiscal."
            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            With TbNotaFaturamento_Total
                ' 1 is the open state; the shared recordset is closed so Abrir_RecordSet can
                ' reopen it with the new query.
                If .State = 1 Then
                    .Close()
                End If
            End With

            ' Every column is wrapped in ISNULL(SUM(...), 0), so the query always returns exactly
            ' one row, all zeros when no invoice matches. The Fields reads below therefore never
            ' hit an empty recordset. An empty lbl_Cod makes Val return 0.
            X_sql = "SELECT ISNULL(SUM(NR_ITENS),0) AS NR_ITENS, ISNULL(SUM(VL_TRIBUTOS_NF), 0) " & _
                                    "AS VL_TRIBUTOS_NF, ISNULL(SUM(VL_ICMS_TOTAL_NF),0) AS VL_ICMS_TOTAL_NF, ISNULL(SUM(VL_PRE_EMPREGO),0) AS VL_PRE_EMPREGO, " & _
                                    "ISNULL(SUM(VL_DESCONTO_ITENS),0) AS VL_DESCONTO_ITENS, ISNULL(SUM(VL_DESCONTO_SERVICOS),0) AS VL_DESCONTO_SERVICOS, " & _
                                    "ISNULL(SUM(VL_DESCONTO_PIS_COFINS),0) AS VL_DESCONTO_PIS_COFINS, ISNULL(SUM(VL_PRODUTOS),0) AS VL_MATERIAIS, " & _
                                    "ISNULL(SUM(VL_IMPOSTO_RETIDO_SERVICOS),0) AS VL_RETENCOES, ISNULL(SUM(VL_IMPOSTO_RETIDO_PRODUTOS),0) AS VL_RETENCOES_PRODUTOS, " & _
                                    "ISNULL(SUM(VL_SERVICOS),0) AS VL_SERVICOS, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, " & _
                                    "ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, ISNULL(SUM(VL_IPI),0) AS VL_IPI, " & _
                                    "ISNULL(SUM(VL_ICMS_SUBST),0)  AS VL_ICMS_SUBST, ISNULL(SUM(VL_TOTAL),0) AS VL_TOTAL, " & _
                                    "ISNULL(SUM(VL_MATERIAIS_CONTRATO),0) AS VL_MATERIAIS_CONTRATO, " & _
                                    "ISNULL(SUM(VL_TRIBUTOS_NF_FEDERAL), 0) AS VL_TRIBUTOS_NF_FEDERAL, " & _
                                    "ISNULL(SUM(VL_TRIBUTOS_NF_ESTADUAL), 0) AS VL_TRIBUTOS_NF_ESTADUAL, " & _
                                    "ISNULL(SUM(VL_TRIBUTOS_NF_MUNICIPAL), 0) AS VL_TRIBUTOS_NF_MUNICIPAL " & _
                                    "FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & Val(lbl_Cod.Text) & ")"

            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbNotaFaturamento_Total, X_sql)

            X_sql = String.Empty

            With TbNotaFaturamento_Total
                .Requery()

                Vl_Desconto_Itens = .Fields("VL_DESCONTO_ITENS").Value
                Vl_Desconto_Servicos = .Fields("VL_DESCONTO_SERVICOS").Value
                ed_VlBase_ICMS.Text = .Fields("VL_BASE_ICMS").Value
                ed_VlBase_ICMS_Subst.Text = .Fields("VL_BASE_ICMS_SUBST").Value
                ed_VlICMS.Text = .Fields("Vl_ICMS").Value
                ed_VlICMS_Subst.Text = .Fields("Vl_ICMS_SUBST").Value
                ed_VlIPI.Text = .Fields("Vl_IPI").Value
                ' The product total is read from the column aliased VL_MATERIAIS, which is
                ' VL_PRODUTOS summed; Verifica_Itens tests this field.
                ed_VlProdutos.Text = .Fields("VL_MATERIAIS").Value
                ed_VlServicos.Text = .Fields("VL_SERVICOS").Value
                ' The approximate tax field adds four columns, e.g. 10 + 5 + 3 + 2 gives 20.
                ed_VlAproxTributos.Text = .Fields("VL_TRIBUTOS_NF").Value + .Fields("VL_TRIBUTOS_NF_FEDERAL").Value + .Fields("VL_TRIBUTOS_NF_ESTADUAL").Value + .Fields("VL_TRIBUTOS_NF_MUNICIPAL").Value

                ed_VlTotalNF.Text = .Fields("VL_TOTAL").Value
                ed_NrItens.Text = .Fields("NR_ITENS").Value
                ed_VlRetencoes.Text = .Fields("VL_RETENCOES").Value
                ed_VlRetencoes_Produtos.Text = .Fields("VL_RETENCOES_PRODUTOS").Value
                ' Total discount adds the item, service and PIS/COFINS discounts to the header
                ' discount typed in txt_VlDesconto, e.g. 5 + 2 + 1 + 10 gives 18. If
                ' txt_VlDesconto is not numeric, CDbl throws and the remaining fields are left
                ' unset.
                ed_VlTotal_Descontos.Text = CDbl(.Fields("VL_DESCONTO_ITENS").Value) + .Fields("VL_DESCONTO_SERVICOS").Value + CDbl(.Fields("VL_DESCONTO_PIS_COFINS").Value) + CDbl(txt_VlDesconto.Text)
                ed_VlTotal_Materiais_Contrato.Text = .Fields("VL_MATERIAIS_CONTRATO").Value
                ' These two totals are kept in form variables rather than in text boxes.
                Vl_Pre_Emprego = .Fields("VL_PRE_EMPREGO").Value
                Vl_ICMS_Total_NF = .Fields("VL_ICMS_TOTAL_NF").Value
            End With

            ' Values are assigned raw above, and Formata_Campos then formats them for display.
            Formata_Campos()

            Loading_Fim()

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Verif_Duplicidade()
        Try

            ' The check needs both a numeric customer code and a numeric document number;
            ' otherwise it returns without querying.
            If Not IsNumeric(txt_Cliente.Text) Or Not IsNumeric(ed_Documento.Text) Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Duplicidade."
            System.Windows.Forms.Application.DoEvents()

            Dim Tb_Aux As New ADODB.Recordset
            Dim X_Sql As String

            With Tb_Aux
                .ActiveConnection = CnBanco
                .CursorLocation = 3
            End With

            ' The customer code is matched against CD_FORNECEDOR and concatenated unquoted, which
            ' relies on the numeric check above; the document number is compared as quoted text.
            X_Sql = "SELECT CD_LANCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_FORNECEDOR = " & txt_Cliente.Text & ") AND (NR_DOCUMENTO = '" & ed_Documento.Text & "')"
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Aux, X_Sql)

            X_Sql = String.Empty

            ' Any match counts as a duplicate; when the user answers Yes, the first match's
            ' CD_LANCAMENTO goes into Codigo_Pesquisado and Localizar loads it.
            If Tb_Aux.RecordCount > 0 Then
                If MsgBox("REGISTRO DUPLICADO." & vbCr & "Deseja Visualizar o Lançamento?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    System.Windows.Forms.Application.DoEvents()
                    'Abre o formulario do registro localizado
                    If txt_Codigo.Enabled Then
                        txt_Codigo.Focus()
                    End If

                    Codigo_Pesquisado = Tb_Aux.Fields("CD_LANCAMENTO").Value
                    Localizar()
                End If
            Else
                ' With no duplicate the code jumps past the "Pronto." status update, so the status
                ' bar keeps the checking message.
                GoTo Libera
            End If

            Tb_Aux.Close()
            Tb_Aux = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            Exit Sub
Libera:
            Tb_Aux.Close()
            Tb_Aux = Nothing
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Get_Cotacao_Moeda()

        Try
            ' Both the currency code and the emission date must be valid, or the rate field is
            ' left as it is.
            If Not IsNumeric(txt_Moeda.Text) Then
                Exit Sub
            End If

            If Not IsDate(txt_DtEmissao.Text) Then
                Exit Sub
            End If

            ' Formata_Campos runs before the lookup and again after the rate is written.
            Formata_Campos()
            frm_Principal.st_Status.Text = "Aguarde... Buscando Cotação da Moeda."
            System.Windows.Forms.Application.DoEvents()

            ' A currency with no quote rows at all gets rate 1; otherwise the rate is looked up
            ' for the emission date.
            If Busca_Count("TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & "  ") > 0 Then
                ' Both dates are turned into yyyy-mm-dd text before they are compared, so only the
                ' calendar day of DT_COTACAO matters and its time of day is ignored.
                txt_VlCotacao.Text = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & " AND CONVERT(VARCHAR, DT_COTACAO, 23) = CONVERT(VARCHAR, '" & Format(CDate(txt_DtEmissao.Text), "yyyy-MM-dd") & "', 102)", "", "", False)
            Else
                txt_VlCotacao.Text = 1
            End If

            Formata_Campos()

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
