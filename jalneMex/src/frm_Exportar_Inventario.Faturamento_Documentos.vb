' Builds a pipe-delimited text report of billing documents and returns for a date range, company,
' branch, customer and material chosen on the form. It first empties this user's rows in three
' temporary tables and refills them with INSERT…SELECT statements: sales notes ('NFV'),
' point-of-sale products and services ('PDV') and service notes ('NFS') go into TMP_FATURAMENTO,
' and returns ('DVO', 'DON', 'DVC') go into TMP_FATURAMENTO_DEVOLUCOES. It then reads those rows
' back, writing one line per item and one total line per document, first for billing grouped by
' origin and then for returns. A final line gives billing minus returns. Every temporary row
' carries CD_USUARIO = Codigo_Usuario, so inserts and reads must use the same user code.
Imports System.IO
Imports System.Globalization

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    Public Sub Faturamento_Documentos()
        Dim SW As StreamWriter
        Dim Ds_Complemento_C As String = ""
        Dim Ds_Complemento As String = String.Empty

        ' A box holding only spaces counts as empty, so no customer condition is added.
        If Trim(Me.txt_Entidade.Text) <> "" Then
            Ds_Complemento_C = " AND CD_CLIENTE =  " & Val(Me.txt_Entidade.Text).ToString(CultureInfo.InvariantCulture) & ""
        End If
        Dim Ds_Complemento_F As String = ""
        ' Material filter, built and used in the same way as the customer filter: it narrows only
        ' the read-back queries, not what is copied into the temporary tables.
        If Trim(txt_Produto.Text) <> "" Then
            Ds_Complemento_F = " AND CD_MATERIAL =  " & Val(Me.txt_Produto.Text).ToString(CultureInfo.InvariantCulture) & ""
        End If

        Try
            ' And evaluates both IsDate calls, and the comparison runs only when both texts are
            ' dates. A reversed range clears both boxes and leaves before Loading_Inicia and
            ' before any table is emptied, so nothing needs undoing.
            If IsDate(Me.txt_DtInicial.Text) And IsDate(Me.txt_DtFinal.Text) Then
                If CDate(Me.txt_DtFinal.Text) < CDate(Me.txt_DtInicial.Text) Then
                    MsgBox("Data Final inferior à Data Inicial.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Me.txt_DtFinal.Text = ""
                    Me.txt_DtInicial.Text = ""
                    Exit Sub
                End If
            End If

            ' The Static timing fields keep their storage between calls, but Hr_Inicio is
            ' reassigned to Now on every run, so the elapsed time reported at the end covers only
            ' the current run.
            Static Hr_Inicio As DateTime = Nothing
            Static Hr_Fim As DateTime
            Hr_Inicio = Now
            Dim TimeDiff As TimeSpan

            ' Opens the loading indicator. Every later exit path calls Loading_Fim: the
            ' empty-result branch, the start of the returns section, the Catch block and the line
            ' after End Try.
            Call Loading_Inicia()

            Progress_Bar.Maximum = 0
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0


            ' Filter and text buffers for the run. Ds_Exportar_Arquivo is reused for every output
            ' line and is reset to empty after each WriteLine.
            Dim Sql As String = String.Empty
            Dim Sql_FATNFV_Resumo As String
            Dim Sql_FATNFV_Produto As String
            Dim Sql_FATNFC_Produto As String
            Dim Sql_FAT15Z_Produto As String
            Dim Sql_Devolucao_Produto As String
            Dim Ds_Exportar_Arquivo As String

            ' Emission-date window shared by every billing insert. Both dates are written as
            ' yyyy-MM-dd text and converted on the server with CONVERT style 102, so the SQL does
            ' not depend on the regional date format of the client. BETWEEN includes both end
            ' dates.
            Dim Ds_Sql As String = " (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            Sql_FATNFV_Produto = String.Empty
            Sql_FATNFV_Resumo = String.Empty
            Sql_FATNFC_Produto = String.Empty
            Sql_FAT15Z_Produto = String.Empty
            Ds_Exportar_Arquivo = String.Empty
            Sql_Devolucao_Produto = String.Empty
            ' Cleared again because the company/branch fragment is rebuilt on each run from the
            ' two boxes. Either box may be empty, in which case its condition is left out.
            Ds_Complemento = ""
            If Trim(Me.txt_Empresa.Text).Length > 0 Then
                ' Val keeps only the leading number and InvariantCulture always gives a period as
                ' the decimal separator, so the number text in the SQL is the same under any
                ' regional setting.
                Ds_Complemento = " AND CD_EMPRESA = " & Val(Me.txt_Empresa.Text).ToString(CultureInfo.InvariantCulture) & ""
            End If
            If Trim(Me.txt_Filial.Text).Length > 0 Then
                Ds_Complemento = Ds_Complemento & " AND CD_FILIAL = " & Val(Me.txt_Filial.Text).ToString(CultureInfo.InvariantCulture) & ""
            End If
            ' Insert filters. The NFV, NFC and 15Z filters are the same apart from spacing:
            ' emission window, status 2, a positive CD_LANCAMENTO and the X_EXIBIR_REL_FATURAMENTO
            ' flag, plus company/branch. The return filter keeps only the window and
            ' company/branch, with no status or flag condition.
            Sql_FATNFV_Produto = Ds_Sql & " AND (CD_STATUS = 2) AND (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FATURAMENTO = 1)" & Ds_Complemento
            Sql_FATNFV_Resumo = Ds_Sql & " AND (CD_STATUS = 2) " & Ds_Complemento
            Sql_FATNFC_Produto = Ds_Sql & " AND (CD_STATUS = 2) AND (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FATURAMENTO = 1) " & Ds_Complemento
            Sql_FAT15Z_Produto = Ds_Sql & " AND (CD_STATUS = 2) AND (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FATURAMENTO = 1) " & Ds_Complemento
            Sql_Devolucao_Produto = Ds_Sql & Ds_Complemento

            '--------------------------------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Removes only this user's earlier rows, so a rerun does not add to stale data and
            ' other users' rows are not affected. All three deletes must finish before the
            ' inserts, or old and new rows would be summed together.
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO WHERE CD_USUARIO = " & Codigo_Usuario)
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO_CARTEIRA_FORMA_PAGAMENTO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            '-------------------------------------------------------------------------- INSERE NESTA TABELA TEMPORARIA TODOS OS VALORES INICIAIS --------------------
            '--------------------------------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Faturamento."
            Application.DoEvents()

            ' Copies sales-note items as origin 'NFV'. Along the way, DT_SAIDA fills both
            ' DT_ENTREGA and DT_SAIDA, NR_DOCUMENTO doubles as NR_CUPOM_FISCAL, and
            ' NR_QUANTIDADE_PESO is quantity times NR_INDICE (5 units with index 2 give 10).
            ' VL_DESCONTO receives the source's VL_DESCONTO_RATEADO.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,      CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_DESCONTO,         VL_DESCONTO_ITEM, PR_DESCONTO_PEDIDO,  VL_FRETE_FOB, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_DESCONTO_FINANCEIRO, X_PROMOCAO, VL_DESCONTO_ITEM_PEDIDO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, CD_ORCAMENTO, CD_ORDEM_SERVICO, CD_CLASSIFICACAO) " &
                        "SELECT 			     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	      DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL, 	       VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	    VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, PR_DESCONTO_PEDIDO,  VL_FRETE_FOB, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, PR_DESCONTO_FINANCEIRO, X_PROMOCAO, VL_DESCONTO_ITEM_PEDIDO, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'NFV',      CD_ORCAMENTO, CD_ORDEM_SERVICO, CD_CLASSIFICACAO " &
                           "FROM DBO.SRE_REL_FATURAMENTO " &
                           "WHERE (" & Sql_FATNFV_Produto & ")", ,)
            ' Copies point-of-sale product items as origin 'PDV'. The coupon number fills both
            ' NR_DOCUMENTO and NR_CUPOM_FISCAL, so these rows are grouped by coupon in the report.
            ' DT_ENTREGA comes from DT_CUPOM_FISCAL, NR_PLACA is an empty string, and freight,
            ' insurance and other charges are inserted as 0.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, VL_IPI_ACRESCIMO, CD_CLASSIFICACAO) " &
                           "SELECT 				     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	      DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, '',       VL_UNITARIO, VL_TOTAL, 	     VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST,        VL_PIS, VL_COFINS, 0,        0,         0,         VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'PDV',      VL_IPI_ACRESCIMO, CD_CLASSIFICACAO " &
                           "FROM DBO.SRE_REL_FATURAMENTO_PDV " &
                           "WHERE (" & Sql_FAT15Z_Produto & ")", ,)

            '---------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Serviços PDV."
            Application.DoEvents()
            ' Copies point-of-sale service items, also as 'PDV'. They therefore share one origin
            ' group with the products inserted just before. These rows additionally carry the ISS
            ' rate, base and value, and are selected with the same filter as the point-of-sale
            ' products.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, AL_ISS, VL_BASE_ISS, VL_ISS, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, CD_CLASSIFICACAO) " &
                           "SELECT 				     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	        DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, '',       VL_UNITARIO, VL_TOTAL, 	       VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, VL_ICMS, VL_ICMS_SUBST,        VL_PIS, VL_COFINS, 0,        0,         0,         VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, AL_ISS, VL_BASE_ISS, VL_ISS, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'PDV',      CD_CLASSIFICACAO " &
                           "FROM DBO.SRE_REL_FATURAMENTO_PDV_SERVICOS " &
                           "WHERE (" & Sql_FAT15Z_Produto & ")", ,)
            '-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Serviços."
            Application.DoEvents()
            ' Copies service-note items as 'NFS'. CD_SERVICO and DS_SERVICO go into the material
            ' columns, VL_CUSTO_OS goes into VL_CUSTO_MEDIO, and last purchase, ICMS, ICMS
            ' substitution, freight, insurance and other charges are 0. This is the only billing
            ' insert that fills VL_DESCONTO_RETENCOES, which the line-total formula subtracts.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_FRETE_FOB, PR_DESCONTO_FINANCEIRO, AL_ISS, VL_BASE_ISS, VL_ISS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RETENCOES, VL_DESCONTO,         VL_DESCONTO_ITEM, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO,  DS_ORIGEM, CD_CLASSIFICACAO) " &
                           "SELECT 				     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_ENTIDADE_AUTORIZADA, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_SERVICO,  DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_SERVICO,  DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	        DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL, 	     0,                VL_CUSTO_OS,    VL_CUSTO_REPOSICAO, VL_COMISSAO, PR_COMISSAO, 0,       0, 	                VL_PIS, VL_COFINS, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, VL_FRETE_FOB, PR_DESCONTO_FINANCEIRO, AL_ISS, VL_BASE_ISS, VL_ISS, 0,        0,         0,         VL_DESCONTO_RETENCOES, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'NFS',      CD_CLASSIFICACAO  " &
                           "FROM DBO.SRE_REL_FATURAMENTO_SERVICOS " &
                           "WHERE (" & Sql_FATNFC_Produto & ")", ,)

            '------------------------------------------------------------------------------------------------------------------
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO,          DS_ORIGEM, CD_CLASSIFICACAO) " &
                           "SELECT 				                " & Codigo_Usuario & " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	      DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	      VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO_RATEADO, 'DVO',      CD_CLASSIFICACAO " &
                           "FROM DBO.SRE_REL_OUTRAS_NOTAS_DEVOLUCOES " &
                           "WHERE " & Sql_Devolucao_Produto, ,)

            ' At this point the 'DVO' rows from SRE_REL_OUTRAS_NOTAS_DEVOLUCOES are already in
            ' TMP_FATURAMENTO_DEVOLUCOES. Each is flagged X_DEVOLUCAO = 1 and its VL_DESCONTO is
            ' taken from VL_DESCONTO_RATEADO. The remaining returns are copied one item at a time
            ' below.
            Dim Rst_Itens As New ADODB.Recordset
            Sql_Devolucao_Produto = String.Empty
            ' Replaces the return filter with a subquery over entry-invoice items. It keeps
            ' emitted notes referenced as returned by entry items with status 2 whose DT_ENTRADA
            ' falls in the window. The date tested here is the entry date, not the emission date,
            ' and company/branch are not applied.
            Sql_Devolucao_Produto = "CD_NOTA IN (" &
                             "SELECT CD_NOTA_EMITIDA_DEVOLUCAO " &
                             "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                             "WHERE (CD_STATUS = 2) AND (CD_NOTA_EMITIDA_DEVOLUCAO IS NOT NULL) AND " &
                             "(DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

            With Rst_Itens
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount report the real number of rows, and the
                ' loop below relies on that value.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()
                ' ISNULL turns missing item, note and salesperson codes into 0. A 0 is still a
                ' valid number when the values are pasted into the per-item INSERT below.
                Sql = "SELECT " &
                      "ISNULL(CD_ITEM, 0) AS CD_ITEM, " &
                      "ISNULL(CD_NOTA, 0) AS CD_LANCAMENTO, " &
                      "ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " &
                      "FROM DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                      "WHERE " & Sql_Devolucao_Produto
                ' Opens the list of emitted-note items that were returned through the shared
                ' Abrir_RecordSet routine. An empty list skips the whole 'DON' step.
                Call Abrir_RecordSet(Rst_Itens, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' Matches one emitted-note item to its rows in SRE_REL_COMPRAS_DEVOLUCOES
                        ' by note, item and entry-date window. For example, note 57 item 3 gives
                        ' "(CD_NOTA_EMITIDA_DEVOLUCAO = 57) AND (CD_ITEM_DEVOLUCAO = 3) AND
                        ' (DT_ENTRADA BETWEEN …)". The insert that follows tags the rows 'DON'. It
                        ' writes the emitted item's salesperson into CD_VENDEDOR as a literal and
                        ' stores the emitted note number in NR_CUPOM_FISCAL.
                        Sql_Devolucao_Produto = "(CD_NOTA_EMITIDA_DEVOLUCAO = " & .Fields("CD_LANCAMENTO").Value & ") AND " &
                        "(CD_ITEM_DEVOLUCAO = " & .Fields("CD_ITEM").Value & ") AND " &
                        "(DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " &
                        "CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                        '------------------------------------------------------------------------------------------
                        CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE,      CD_VENDEDOR,                     CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, VL_DESCONTO_ITEM, VL_DESCONTO,          DS_ORIGEM, CD_CLASSIFICACAO) " &
                               "SELECT 				                " & Codigo_Usuario & " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " & .Fields("CD_VENDEDOR").Value & ", CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	       DT_EMISSAO, NR_DOCUMENTO, CD_NOTA_EMITIDA_DEVOLUCAO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL, 	      VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	   VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, VL_DESCONTO_ITEM, VL_DESCONTO_RATEADO, 'DON',      CD_CLASSIFICACAO " &
                               "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES " &
                               "WHERE " & Sql_Devolucao_Produto, ,)

                        '------------------------------------------------------------------------------------------

                        .MoveNext()
                    Loop
                End If
                ' Closes the cursor before releasing it, and the next block uses its own
                ' recordset.
                .Close()
            End With
            Rst_Itens = Nothing

            Dim Rst_Itens1 As New ADODB.Recordset

            With Rst_Itens1
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = 1 Then .Close()

                ' The same two-step pattern for billing notes. The subquery keeps CD_LANCAMENTO
                ' values referenced as returned by entry items with status 2 in the entry-date
                ' window. Each matching billing-note item then triggers its own insert.
                Sql_Devolucao_Produto = "CD_LANCAMENTO IN(" &
                             "SELECT CD_NOTA_FATURAMENTO_DEVOLUCAO " &
                             "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                             "WHERE (CD_STATUS = 2) AND (CD_NOTA_FATURAMENTO_DEVOLUCAO IS NOT NULL) AND " &
                             "(DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"
                ' ISNULL again keeps each value usable as a number in the per-item filter and in
                ' the salesperson literal.
                Sql = "SELECT " &
                      "ISNULL(CD_ITEM, 0) AS CD_ITEM, " &
                      "ISNULL(CD_LANCAMENTO, 0) AS CD_LANCAMENTO, " &
                      "ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " &
                      "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                      "WHERE " & Sql_Devolucao_Produto
                Call Abrir_RecordSet(Rst_Itens1, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' The filter uses only note and item. Unlike the 'DON' filter, no
                        ' entry-date condition is repeated here, so every matching return row for
                        ' that item is copied. The insert below tags them 'DVC', and NR_DOCUMENTO
                        ' also fills NR_CUPOM_FISCAL.
                        Sql_Devolucao_Produto = "(CD_NOTA_FATURAMENTO_DEVOLUCAO = " & .Fields("CD_LANCAMENTO").Value & ") AND " &
                        "(CD_ITEM_DEVOLUCAO = " & .Fields("CD_ITEM").Value & ")"

                        ' The status text is refreshed on each item, and DoEvents lets the form
                        ' repaint during a long loop.
                        frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - NF Compras."
                        Application.DoEvents()

                        '------------------------------------------------------------------------------------------
                        CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE,      CD_VENDEDOR,                     CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, VL_DESCONTO_ITEM, VL_DESCONTO,          DS_ORIGEM, CD_CLASSIFICACAO) " &
                            "SELECT 				                " & Codigo_Usuario & " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " & .Fields("CD_VENDEDOR").Value & ", CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	       DT_EMISSAO, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, NR_PLACA, VL_UNITARIO, VL_TOTAL, 	      VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	   VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, VL_DESCONTO_ITEM, VL_DESCONTO_RATEADO, 'DVC',      CD_CLASSIFICACAO " &
                            "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES " &
                            "WHERE " & Sql_Devolucao_Produto, ,)
                        '------------------------------------------------------------------------------------------

                        .MoveNext()
                    Loop
                End If
                .Close()
            End With

            Rst_Itens1 = Nothing

            '--------------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim Rst_Produtos As New ADODB.Recordset
            ' Despite its name, Rst_Produtos_Devolucoes reads the billing item rows of one
            ' document and origin. Rst_Documentos walks the origins and Rst_Produtos walks the
            ' document numbers.
            Dim Rst_Produtos_Devolucoes As New ADODB.Recordset
            Dim Rst_Documentos As New ADODB.Recordset
            Rst_Produtos.ActiveConnection = CnBanco
            Rst_Produtos.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Rst_Produtos_Devolucoes.ActiveConnection = CnBanco
            Rst_Produtos_Devolucoes.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Rst_Documentos.ActiveConnection = CnBanco
            Rst_Documentos.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Dim Ds_DataHora As String
            Dim Ds_NomeArquivo As String

            ' Gets the date-time text from Busca_DataHora_Servidor and replaces slashes with
            ' underscores, because "/" cannot appear in a file name.
            Ds_DataHora = Busca_DataHora_Servidor(1)
            Ds_DataHora = Replace(Ds_DataHora, "/", "_")
            Ds_NomeArquivo = String.Empty
            ' The name is built from the product box text, Dt_Inicial, Dt_Final and the time
            ' stamp. File.CreateText creates the file or overwrites one with the same name and
            ' returns a UTF-8 writer that every section below shares.
            Ds_NomeArquivo = Ds_Caminho_Padrao & "Faturamento_Documento_Item_" & txt_Produto.Text & "__" & Dt_Inicial & "--" & Dt_Final & "___" & Ds_DataHora & ".txt"
            SW = File.CreateText(Ds_NomeArquivo)

            ' The Documento_Cl_* and Devolucao_Documento_Cl_* sums are reset for each document.
            ' Documento_Total_Geral and Documento_Total_Geral_Prod_Devolucao run over the whole
            ' export and feed the final |9| line.
            Dim Documento_Cl_Qtd_Entrada As Decimal = 0
            Dim Documento_Cl_Vl_Total_Prod As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral_ICMS As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral_PIS As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral_COFINS As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral_FRETE As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral As Decimal = 0
            Dim Documento_Cl_Vl_Total_Geral_Prod As Decimal = 0
            Dim Documento_Total_Geral As Decimal = 0
            Dim Devolucao_Documento_Cl_Qtd_Entrada As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Prod As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral_ICMS As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral_PIS As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral_COFINS As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral_FRETE As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral As Decimal = 0
            Dim Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao As Decimal = 0
            Dim Documento_Total_Geral_Prod_Devolucao As Decimal = 0

            With Rst_Documentos

                If .State = 1 Then .Close()
                ' Lists the distinct origins of this user's rows through SRE_TMP_FATURAMENTO,
                ' sorted by name. The customer and material filters are not applied here, so an
                ' origin can appear even if none of its rows pass them.
                Sql = " SELECT DS_ORIGEM FROM SRE_TMP_FATURAMENTO WITH (NOLOCK) WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY DS_ORIGEM ORDER BY DS_ORIGEM "
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)

                Sql = String.Empty
                ' If any origin exists, writes the period line and the legend of record types 1,
                ' 2, 5, 6 and 9. All of these go out in one WriteLine, with CR LF between them.
                ' Otherwise it closes the writer, ends the loading indicator, tells the user and
                ' leaves. The file created above stays on disk, empty.
                If .RecordCount > 0 Then
                    Progress_Bar.Maximum = Rst_Documentos.RecordCount
                    Ds_Exportar_Arquivo = "|0|"
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "Dados Referentes ao Período de: " & Me.txt_DtInicial.Text & " à " & Me.txt_DtFinal.Text
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Chr(13) + Chr(10) & "|0|1|NR_CUPOM|COD_CLIENTE|COD_FILIAL|COD_MATERIAL|DESC_MATERIAL|ORIGEM|ENTIDADE_PDV|QUANTIDADE|VALOR_UNIDADE|VL_ICMS|AL_ICMS|VL_PIS|VL_COFINS|VL_FRETE|VALOR_TOTAL_PRODUTOS"
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Chr(13) + Chr(10) & "|0|2|QUANTIDADE|VALOR_PRODUTOS|VALOR_ICMS|VALOR_PIS|VALOR_COFINS|VALOR_FRETE|TOTAL_DA_NOTA|"
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Chr(13) + Chr(10) & "|0|5|NR_CUPOM|COD_CLIENTE|COD_FILIAL|COD_MATERIAL|DESC_MATERIAL|ORIGEM|ENTIDADE_PDV|QUANTIDADE|VALOR_UNIDADE|VL_ICMS|AL_ICMS|VL_PIS|VL_COFINS|VL_FRETE|VALOR_TOTAL_PRODUTOS"
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Chr(13) + Chr(10) & "|0|6|QUANTIDADE|VALOR_PRODUTOS|VALOR_ICMS|VALOR_PIS|VALOR_COFINS|VALOR_FRETE|TOTAL_DA_NOTA|"
                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Chr(13) + Chr(10) & "|0|9|VALOR TOTAL PRODUTOS/SERVIÇOS|VALOR TOTAL DEVOLUÇÕES|TOTAL PRODUTOS - TOTAL DEVOLUÇÕES|"
                    SW.WriteLine(Ds_Exportar_Arquivo)

                    Ds_Exportar_Arquivo = String.Empty

                Else
                    .Close()
                    SW.Close()
                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub
                End If

                '-----------------------------------------------------------------------------------------------------
                .MoveFirst()
                Do While Not .EOF
                    ' Advances once per origin, so after the last origin Value equals the Maximum
                    ' set from the same RecordCount.
                    Progress_Bar.Value += 1
                    Dim Origem As String
                    Origem = .Fields("DS_ORIGEM").Value

                    With Rst_Produtos
                        If .State = 1 Then .Close()
                        ' The document list is not restricted to the current origin. Every
                        ' document number of the user is tried under every origin, and pairs with
                        ' no rows are skipped by the RecordCount test below. For example, 3
                        ' origins and 100 documents give 300 detail queries.
                        Sql = " SELECT NR_DOCUMENTO FROM SRE_TMP_FATURAMENTO WITH (NOLOCK) WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY NR_DOCUMENTO ORDER BY NR_DOCUMENTO "
                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)

                        Sql = String.Empty
                        If .RecordCount > 0 Then
                            Do While Not .EOF
                                ' A null NR_DOCUMENTO converts to an empty string, so its rows are
                                ' collected with IS NULL instead of an equality test. An equality
                                ' test against an empty value would produce invalid SQL.
                                If Rst_Produtos.Fields("NR_DOCUMENTO").Value.ToString.Length > 0 Then
                                    ' NR_DOCUMENTO is pasted without quotes, so it is compared as
                                    ' a number, and the origin is quoted as text. The customer and
                                    ' material fragments narrow the item rows here.
                                    Sql = " SELECT * FROM SRE_TMP_FATURAMENTO WITH (NOLOCK) WHERE NR_DOCUMENTO = " & Rst_Produtos.Fields("NR_DOCUMENTO").Value & " AND CD_USUARIO = " & Codigo_Usuario & Ds_Complemento_C & Ds_Complemento_F & " AND DS_ORIGEM = '" & Origem & "'"
                                Else
                                    Sql = " SELECT * FROM SRE_TMP_FATURAMENTO WITH (NOLOCK) WHERE NR_DOCUMENTO IS NULL AND CD_USUARIO = " & Codigo_Usuario & Ds_Complemento_C & Ds_Complemento_F & " AND DS_ORIGEM = '" & Origem & "'"
                                End If

                                With Rst_Produtos_Devolucoes
                                    If .State = 1 Then .Close()
                                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)

                                    Sql = String.Empty
                                    If .RecordCount > 0 Then
                                        ' Per-document sums start from zero for each document and
                                        ' origin pair that has rows. A pair without rows writes
                                        ' neither item lines nor a |2| line.
                                        Documento_Cl_Qtd_Entrada = 0
                                        Documento_Cl_Vl_Total_Prod = 0
                                        Documento_Cl_Vl_Total_Geral_ICMS = 0
                                        Documento_Cl_Vl_Total_Geral_PIS = 0
                                        Documento_Cl_Vl_Total_Geral_COFINS = 0
                                        Documento_Cl_Vl_Total_Geral_FRETE = 0
                                        Documento_Cl_Vl_Total_Geral = 0
                                        Documento_Cl_Vl_Total_Geral_Prod = 0
                                        .MoveFirst()
                                        Do Until .EOF
                                            ' Holds only the current line's total. That total is
                                            ' written on the |1| line and then added to the
                                            ' document sum.
                                            Documento_Cl_Vl_Total_Geral_Prod = 0
                                            ' Field order follows the |0|1| legend. Values are
                                            ' appended with &, so numbers use the current regional
                                            ' format. This differs from the SQL fragments above,
                                            ' which use InvariantCulture.
                                            Ds_Exportar_Arquivo = "|1|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("NR_DOCUMENTO").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_CLIENTE").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_FILIAL").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_MATERIAL").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_MATERIAL").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_ORIGEM").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_ENTIDADE_PDV").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("NR_QUANTIDADE").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_UNITARIO").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_ICMS").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("AL_ICMS").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_PIS").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_COFINS").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_FRETE").Value
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            ' Line total = products + (ICMS substitution + freight
                                            ' + insurance + IPI + other + item surcharge + spread
                                            ' surcharge − discount − withholdings) − item
                                            ' discount. Point-of-sale lines leave out ICMS
                                            ' substitution. For example, products 100,
                                            ' substitution 10, freight 5, IPI 2, item surcharge 1,
                                            ' discount 4 and item discount 3 give 111 outside PDV
                                            ' and 101 for PDV.
                                            If Origem <> "PDV" Then
                                                Documento_Cl_Vl_Total_Geral_Prod = .Fields("VL_TOTAL_PRODUTOS").Value + (.Fields("VL_ICMS_SUBSTITUICAO").Value + .Fields("VL_FRETE").Value + .Fields("VL_SEGURO").Value + .Fields("VL_IPI").Value + .Fields("VL_OUTRAS").Value + .Fields("VL_ACRESCIMO_ITEM").Value + .Fields("VL_ACRESCIMO_RATEADO").Value - .Fields("VL_DESCONTO").Value - .Fields("VL_DESCONTO_RETENCOES").Value) - .Fields("VL_DESCONTO_ITEM").Value
                                            Else
                                                Documento_Cl_Vl_Total_Geral_Prod = .Fields("VL_TOTAL_PRODUTOS").Value + (.Fields("VL_FRETE").Value + .Fields("VL_SEGURO").Value + .Fields("VL_IPI").Value + .Fields("VL_OUTRAS").Value + .Fields("VL_ACRESCIMO_ITEM").Value + .Fields("VL_ACRESCIMO_RATEADO").Value - .Fields("VL_DESCONTO").Value - .Fields("VL_DESCONTO_RETENCOES").Value) - .Fields("VL_DESCONTO_ITEM").Value
                                            End If
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral_Prod
                                            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                            SW.WriteLine(Ds_Exportar_Arquivo)
                                            Ds_Exportar_Arquivo = String.Empty

                                            ' The document sums add the raw columns. The quantity
                                            ' sum uses NR_QUANTIDADE, not the weighted
                                            ' NR_QUANTIDADE_PESO, and the grand sum adds the
                                            ' computed line totals.
                                            Documento_Cl_Vl_Total_Geral_COFINS = Documento_Cl_Vl_Total_Geral_COFINS + .Fields("VL_COFINS").Value
                                            Documento_Cl_Vl_Total_Geral_FRETE = Documento_Cl_Vl_Total_Geral_FRETE + .Fields("VL_FRETE").Value
                                            Documento_Cl_Vl_Total_Geral_ICMS = Documento_Cl_Vl_Total_Geral_ICMS + .Fields("VL_ICMS").Value
                                            Documento_Cl_Vl_Total_Geral_PIS = Documento_Cl_Vl_Total_Geral_PIS + .Fields("VL_PIS").Value
                                            Documento_Cl_Qtd_Entrada = Documento_Cl_Qtd_Entrada + .Fields("NR_QUANTIDADE").Value
                                            Documento_Cl_Vl_Total_Prod = Documento_Cl_Vl_Total_Prod + .Fields("VL_TOTAL_PRODUTOS").Value
                                            Documento_Cl_Vl_Total_Geral = Documento_Cl_Vl_Total_Geral + Documento_Cl_Vl_Total_Geral_Prod
                                            .MoveNext()
                                        Loop
                                        ' Adds the document total to the billing grand total used
                                        ' by the |9| line. This happens once per document and
                                        ' origin pair.
                                        Documento_Total_Geral = Documento_Total_Geral + Documento_Cl_Vl_Total_Geral
                                        ' Document total line in the |0|2| legend order: quantity,
                                        ' products, ICMS, PIS, COFINS, freight and grand total.
                                        Ds_Exportar_Arquivo = "|2|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Qtd_Entrada
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Prod
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral_ICMS
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral_PIS
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral_COFINS
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral_FRETE
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Documento_Cl_Vl_Total_Geral
                                        Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                        SW.WriteLine(Ds_Exportar_Arquivo)
                                        Ds_Exportar_Arquivo = String.Empty
                                    End If
                                End With
                                ' Advances the document list inside the current origin. The
                                ' MoveNext below advances the origin list.
                                .MoveNext()
                            Loop
                        End If
                    End With
                    .MoveNext()
                Loop

                ' These closes run only after at least one origin was found, so Rst_Produtos was
                ' opened at least once. The detail recordset may never have opened, which is why
                ' its state is tested first.
                Rst_Produtos.Close()
                If Rst_Produtos_Devolucoes.State = 1 Then Rst_Produtos_Devolucoes.Close()
                Rst_Produtos = Nothing
                Rst_Documentos.Close()
                Rst_Documentos = Nothing
                Rst_Produtos_Devolucoes = Nothing
            End With

            '---------------------------------------------------------------------------------------------------------------------------------------------
            '                     INICIO    DEVOLUÇÕES ......SINTETICO
            '------------------------------------------------------------------------------------------------
            Call Loading_Fim()

            '---------------------------------------------------------------------------------------------------------------------------------------------
            Dim Rst_NFC As New ADODB.Recordset
            ' Recordsets for the returns section, all on the shared connection with client-side
            ' cursors.
            Dim Rst_NFC_Produtos As New ADODB.Recordset
            Dim Rst_Documento As New ADODB.Recordset

            Dim Ds_Status As String = String.Empty
            Rst_NFC.ActiveConnection = CnBanco
            Rst_NFC.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Rst_NFC_Produtos.ActiveConnection = CnBanco
            Rst_NFC_Produtos.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Rst_Documento.ActiveConnection = CnBanco
            Rst_Documento.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            With Rst_NFC
                If .State = 1 Then .Close()
                ' Return documents are read straight from TMP_FATURAMENTO_DEVOLUCOES, with the
                ' customer and material filters on both the list and the detail query. Only
                ' documents with matching rows are listed. There is no grouping by origin, so
                ' 'DVO', 'DON' and 'DVC' rows sharing a number are totaled together.
                Sql = " SELECT  NR_DOCUMENTO FROM dbo.TMP_FATURAMENTO_DEVOLUCOES WITH (NOLOCK) WHERE CD_USUARIO = " & Codigo_Usuario & Ds_Complemento_C & Ds_Complemento_F & " GROUP BY NR_DOCUMENTO ORDER BY NR_DOCUMENTO"
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    ' The returns heading is written only when at least one return document
                    ' exists.
                    Ds_Exportar_Arquivo = "|0|" & "DEVOLUÇÕES" & "|" & Me.txt_DtInicial.Text & " à " & Me.txt_DtFinal.Text
                    SW.WriteLine(Ds_Exportar_Arquivo)
                    Ds_Exportar_Arquivo = String.Empty

                    .MoveFirst()
                    Do Until .EOF

                        With Rst_NFC_Produtos
                            If .State = 1 Then .Close()
                            ' Detail rows for one return document, with the same user and filter
                            ' conditions as the list, so this query always finds rows for a listed
                            ' number.
                            Sql = " SELECT * FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WITH (NOLOCK) WHERE NR_DOCUMENTO = " & Rst_NFC.Fields("NR_DOCUMENTO").Value & " AND CD_USUARIO = " & Codigo_Usuario & Ds_Complemento_C & Ds_Complemento_F & ""

                            .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)

                            If .RecordCount > 0 Then
                                ' Return sums reset per document, mirroring the billing section.
                                Devolucao_Documento_Cl_Qtd_Entrada = 0
                                Devolucao_Documento_Cl_Vl_Total_Prod = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral_ICMS = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral_PIS = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral_COFINS = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral_FRETE = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral = 0
                                Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao = 0
                                .MoveFirst()
                                Do Until .EOF
                                    Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao = 0
                                    ' The buffer is empty at this point, because it is reset after
                                    ' every WriteLine, so each |5| line starts clean.
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|5|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("NR_DOCUMENTO").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_CLIENTE").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_FILIAL").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("CD_MATERIAL").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_MATERIAL").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_ORIGEM").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("DS_ENTIDADE_PDV").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("NR_QUANTIDADE").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_UNITARIO").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_ICMS").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("AL_ICMS").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_PIS").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_COFINS").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & .Fields("VL_FRETE").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    ' Nr_Contador counts the |5| lines written. This method never
                                    ' resets it, so it keeps growing from whatever value it had
                                    ' before the call.
                                    Nr_Contador += 1
                                    ' Return line total uses the billing formula without
                                    ' withholdings: products + (substitution + freight + insurance
                                    ' + IPI + other + surcharges − discount) − item discount. For
                                    ' example, products 200, freight 10, discount 5 and item
                                    ' discount 5 give 200.
                                    Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao = (.Fields("VL_TOTAL_PRODUTOS").Value + (.Fields("VL_ICMS_SUBSTITUICAO").Value + .Fields("VL_FRETE").Value + .Fields("VL_SEGURO").Value + .Fields("VL_IPI").Value + .Fields("VL_OUTRAS").Value + .Fields("VL_ACRESCIMO_ITEM").Value + .Fields("VL_ACRESCIMO_RATEADO").Value - .Fields("VL_DESCONTO").Value)) - .Fields("VL_DESCONTO_ITEM").Value
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao
                                    Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                    SW.WriteLine(Ds_Exportar_Arquivo)
                                    Ds_Exportar_Arquivo = String.Empty

                                    Devolucao_Documento_Cl_Vl_Total_Geral_COFINS = Devolucao_Documento_Cl_Vl_Total_Geral_COFINS + .Fields("VL_COFINS").Value
                                    Devolucao_Documento_Cl_Vl_Total_Geral_FRETE = Devolucao_Documento_Cl_Vl_Total_Geral_FRETE + .Fields("VL_FRETE").Value
                                    Devolucao_Documento_Cl_Vl_Total_Geral_ICMS = Devolucao_Documento_Cl_Vl_Total_Geral_ICMS + .Fields("VL_ICMS").Value
                                    Devolucao_Documento_Cl_Vl_Total_Geral_PIS = Devolucao_Documento_Cl_Vl_Total_Geral_PIS + .Fields("VL_PIS").Value
                                    Devolucao_Documento_Cl_Qtd_Entrada = Devolucao_Documento_Cl_Qtd_Entrada + .Fields("NR_QUANTIDADE").Value
                                    Devolucao_Documento_Cl_Vl_Total_Prod = Devolucao_Documento_Cl_Vl_Total_Prod + .Fields("VL_TOTAL_PRODUTOS").Value
                                    Devolucao_Documento_Cl_Vl_Total_Geral = Devolucao_Documento_Cl_Vl_Total_Geral + Devolucao_Documento_Cl_Vl_Total_Geral_Prod_Devolucao

                                    .MoveNext()

                                Loop

                                ' Adds the document's return total to the returns grand total for
                                ' the |9| line.
                                Documento_Total_Geral_Prod_Devolucao = Documento_Total_Geral_Prod_Devolucao + Devolucao_Documento_Cl_Vl_Total_Geral
                                ' Return total line, same field order as |2|, following the |0|6|
                                ' legend.
                                Ds_Exportar_Arquivo = "|6|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Qtd_Entrada
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Prod
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral_ICMS
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral_PIS
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral_COFINS
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral_FRETE
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & Devolucao_Documento_Cl_Vl_Total_Geral
                                Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|"
                                SW.WriteLine(Ds_Exportar_Arquivo)
                                Ds_Exportar_Arquivo = String.Empty

                            End If
                        End With
                        .MoveNext()
                    Loop
                End If
            End With
            ' Final line: billing total, returns total, and billing minus returns. For example,
            ' 111 billed and 200 returned give −89. It is written even when there were no returns,
            ' in which case the middle field is 0.
            Ds_Exportar_Arquivo = Ds_Exportar_Arquivo & "|9|" & Documento_Total_Geral & "|" & Documento_Total_Geral_Prod_Devolucao & "|" & Documento_Total_Geral - Documento_Total_Geral_Prod_Devolucao
            SW.WriteLine(Ds_Exportar_Arquivo)
            '---------------------------------------------------------------------------------------------------------------------------------------------
            Hr_Fim = Now
            ' Elapsed time of this run, shown in seconds with six decimals in the tree view.
            TimeDiff = Hr_Fim.Subtract(Hr_Inicio)
            ' The writer is closed before the success message, so all lines are flushed to the
            ' file by the time the user is told.
            SW.Close()
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")
            ' Appends a short log of the run to the tree view, with a blank node at the end
            ' separating it from the next run.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_NomeArquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & TimeDiff.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            If Rst_NFC_Produtos.State = 1 Then Rst_NFC_Produtos.Close()
            Rst_NFC_Produtos = Nothing

        Catch Ex As Exception
            ' SW is still Nothing if the failure happened before File.CreateText, hence the check.
            ' Lines already written stay in the file. Trata_Erros receives the message and the
            ' name of this method.
            If SW IsNot Nothing Then SW.Close()
            Call Loading_Fim()
            Call Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

        ' Runs after both a normal finish and a handled error. Exits made inside the Try with Exit
        ' Sub skip it and handle the indicator themselves.
        Call Loading_Fim()

    End Sub
End Class
