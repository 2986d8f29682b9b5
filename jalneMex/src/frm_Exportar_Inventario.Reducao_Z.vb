' Builds a pipe-delimited text file of fiscal-printer reductions for the dates in txt_DtInicial
' and txt_DtFinal. Reducao_Z first clears this user's rows from three temporary tables. It then
' fills TMP_FATURAMENTO with PDV sales and services, and TMP_FATURAMENTO_DEVOLUCOES with three
' kinds of returns tagged DVO, DVC and DON. It reads SRE_TMP_FATURAMENTO back grouped by printer,
' reduction, material and document, writing one record type per level, with a type 0 layout header
' first and a type 100 file total last. Running totals are reset at each level and rolled up into
' the next, and every read of the temporary data is keyed by Codigo_Usuario.
Imports System.IO
Imports ADODB

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export on the UI thread. Each status change is followed by
    ''' Application.DoEvents so the text can repaint before the next blocking statement. Any
    ''' exception, including text in either date box that CDate cannot parse, ends in the Catch
    ''' block.
    ''' </summary>
    Public Sub Reducao_Z()

        ' Declared outside Try so the Catch block can close a writer opened before the failure;
        ' Nothing means the file was never created.
        Dim SW As StreamWriter = Nothing

        Try
            ' Paired with Loading_Fim on each of the three ways out: no data, success and the
            ' Catch block.
            Loading_Inicia()

            ' Static keeps the variable alive between calls, but it is reassigned to Now on every
            ' run, so the elapsed time logged at the end covers only this run.
            Static dt_InicioGeracao As DateTime

            dt_InicioGeracao = Now

            Static dt_FimGeracao As DateTime = DateTime.MinValue

            Dim ts_Decorrido As TimeSpan

            ' Maximum is set later, once the printer count is known; Value then rises by one per
            ' printer.
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            Dim tb_Empresas As ADODB.Recordset
            Dim tb_DadosFat As ADODB.Recordset

            Dim sb_Registro As String = String.Empty
            Dim sb_Linha As String = String.Empty
            Dim sb_Sql As String = String.Empty
            Dim sb_CodReducao As String = String.Empty
            ' Totals come in three levels: per material, reset for each material; per reduction,
            ' reset for each reduction; and per file, the Arquivo ones, never reset. Several names
            ' do not match what they hold, so each is described where it is summed.
            Dim vl_TotalQuantia As Decimal = Decimal.Zero
            Dim vl_TotReducao As Decimal = Decimal.Zero
            Dim vl_TotValorItensRedu As Decimal = Decimal.Zero
            Dim vl_TotValIt As Decimal = Decimal.Zero
            Dim vl_TotDif As Decimal = Decimal.Zero
            Dim vl_Quantia As Decimal = Decimal.Zero
            Dim vl_ValorLiquido As Decimal = Decimal.Zero
            Dim vl_TotalAliquota As Decimal = Decimal.Zero
            Dim vl_TotalSubsTrib As Decimal = Decimal.Zero
            Dim vl_SubTotalST As Decimal = Decimal.Zero
            Dim vl_Aliq As Decimal = Decimal.Zero
            Dim vl_TotVLiq As Decimal = Decimal.Zero
            Dim vl_TotalGeral1 As Decimal = Decimal.Zero
            Dim vl_TotalGeral2 As Decimal = Decimal.Zero
            Dim vl_TotalGeralArquivo As Decimal = Decimal.Zero
            Dim vl_TotalGeral2Arquivo As Decimal = Decimal.Zero
            Dim vl_TotalGeral3Arquivo As Decimal = Decimal.Zero
            Dim vl_TotValItemArquivo As Decimal = Decimal.Zero
            Dim vl_TotValReducaoArquivo As Decimal = Decimal.Zero
            Dim vl_ValorLiquidoArquivo As Decimal = Decimal.Zero
            Dim sb_Where1 As String = String.Empty
            Dim sb_Where2 As String = String.Empty

            Dim tb_DadosNotas As ADODB.Recordset
            Dim tb_DadosItens As ADODB.Recordset
            Dim tb_Aliquota As ADODB.Recordset
            Dim ds_DataHora As String
            Dim tb_Tributacao As ADODB.Recordset

            ' Shared by both PDV inserts. It keeps rows with CD_LANCAMENTO > 0,
            ' X_EXIBIR_REL_FATURAMENTO = 1 and CD_STATUS = 2 whose emission date lies within the
            ' range, both ends included. The dates are parsed with CDate and rewritten as
            ' yyyy-MM-dd, so the SQL text does not depend on how the user typed them.
            sb_Where2 = " (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FATURAMENTO = 1)  AND (CD_STATUS = 2) AND " &
                              "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" &
                              Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                              " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                              "', " & "102)) "

            'DELETA OS REGISTROS DA TABELA TEMPORARIA
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ' Each run starts from empty user rows in the temporary tables; without these deletes,
            ' rows from an earlier run would remain beside the new ones.
            ' TMP_FATURAMENTO_CARTEIRA_FORMA_PAGAMENTO is only cleared in this method, never
            ' filled.
            CnBanco.Execute(
                "DELETE FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            CnBanco.Execute(
                "DELETE FROM DBO.TMP_FATURAMENTO_CARTEIRA_FORMA_PAGAMENTO WHERE (CD_USUARIO = " & Codigo_Usuario &
                ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Vendas PDV/ECF."
            ' Two INSERT ... SELECT statements follow, goods then services, both tagged DS_ORIGEM
            ' 'PDV'. The coupon number fills both NR_DOCUMENTO and NR_CUPOM_FISCAL, and
            ' DT_CUPOM_FISCAL fills DT_ENTREGA. NR_QUANTIDADE_PESO is quantity times NR_INDICE,
            ' NR_PLACA is empty, and freight, insurance and other charges are stored as 0.
            Application.DoEvents()

            'REGISTROS DE VENDAS PDV 
            CnBanco.Execute(
                "INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_STATUS, " &
                "DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                " CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, " &
                "DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, " &
                "VL_TOTAL_PRODUTOS, VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, " &
                "VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, " &
                "VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, " &
                "DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, " &
                "PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                " DS_ORIGEM, VL_IPI_ACRESCIMO, CD_CLASSIFICACAO) SELECT " &
                "				     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_STATUS, " &
                "DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                " CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                "	       DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, '',       VL_UNITARIO, VL_TOTAL, " &
                "	      VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, " &
                "VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, " &
                "VL_ICMS, VL_ICMS_SUBST,        VL_PIS, VL_COFINS, 0,        0,         0,         " &
                "VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                "CD_IMPRESSORA, PR_LUCRO_CALCULADO, " &
                "VL_MARGEM_CALCULADA, PR_MARGEM_CALCULADA, X_PROMOCAO, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'PDV',      VL_IPI_ACRESCIMO, CD_CLASSIFICACAO " &
                "FROM DBO.SRE_REL_FATURAMENTO_PDV WHERE (" & sb_Where2 & ")")

            'INSERÇÃO DE VENDAS DE NOTA DE SERVIÇO 
            CnBanco.Execute(
                "INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO,          CD_ID_ITEM, CD_CONVENIO_LANCAMENTO, CD_STATUS, DS_STATUS, " &
                "CD_FORNECEDOR_PRINCIPAL, " &
                "CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                "CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, " &
                "DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, " &
                "VL_TOTAL_PRODUTOS, VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, " &
                "VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, " &
                "VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, " &
                "DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, CD_IMPRESSORA, AL_ISS, VL_BASE_ISS, " &
                "VL_ISS, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                " DS_ORIGEM, CD_CLASSIFICACAO) SELECT " &
                "				     " & Codigo_Usuario & " , CD_ID,      CD_CONVENIO_LANCAMENTO, CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, " &
                "CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                "CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                "	        DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, '',       VL_UNITARIO, VL_TOTAL, " &
                "	       VL_ACRESCIMO_RATEADO, VL_ACRESCIMO_ITEM, VL_ULTIMA_COMPRA, VL_CUSTO_MEDIO, VL_CUSTO_REPOSICAO, " &
                "VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, AL_ICMS, " &
                "VL_ICMS, VL_ICMS_SUBST,        VL_PIS, VL_COFINS, 0,        0,         0,         " &
                "VL_DESCONTO, VL_DESCONTO_ITEM, CD_REDUCAO_Z, DT_MOVIMENTO_REDUCAO_Z, DT_REDUCAO_Z, HR_REDUCAO_Z, VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                "CD_IMPRESSORA, AL_ISS, VL_BASE_ISS, VL_ISS, DS_ENTIDADE_PDV, NR_CPFCNPJ_ENTIDADE_PDV, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, 'PDV',      CD_CLASSIFICACAO " &
                "FROM DBO.SRE_REL_FATURAMENTO_PDV_SERVICOS WHERE (" & sb_Where2 & ")")

            ' Returns from other invoices use only the emission-date range, without the status and
            ' report flags of the PDV filter. They go to TMP_FATURAMENTO_DEVOLUCOES with
            ' X_DEVOLUCAO = 1 and origin 'DVO'. The note number fills both NR_DOCUMENTO and
            ' NR_CUPOM_FISCAL, and VL_DESCONTO_RATEADO fills VL_DESCONTO.
            sb_Where1 = "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                        "', 102) " &
                        "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - Outras NF."
            Application.DoEvents()

            'DADOS DEVOLUCOES 
            CnBanco.Execute(
                "INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, " &
                "DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                "CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, " &
                "DT_ENTREGA, DT_SAIDA, NR_DOCUMENTO, " &
                "NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, " &
                "VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, " &
                "VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, " &
                "NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, " &
                "PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO, " &
                "         DS_ORIGEM, CD_CLASSIFICACAO) SELECT " &
                "				                " & Codigo_Usuario &
                " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, " &
                "CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                "CD_VEICULO, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " &
                "CD_VENDEDOR, CD_TRANSPORTADOR, " &
                "CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                "	      DT_EMISSAO, DT_SAIDA,   DT_SAIDA, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, " &
                "NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_COMISSAO, PR_COMISSAO, VL_BASE_ICMS, VL_ICMS, " &
                "VL_ICMS_SUBST, " &
                "	      VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, NR_ORDEM_COMPRA, " &
                "NR_ORDEM_CARREGAMENTO, DS_OBS, DS_MOTIVO_CANCELAMENTO, PR_LUCRO_CALCULADO, VL_MARGEM_CALCULADA, " &
                "PR_MARGEM_CALCULADA, VL_FRETE_FOB, VL_DESCONTO_ITEM, NR_PESO_BRUTO, NR_PESO_LIQUIDO, VL_DESCONTO_RATEADO, 'DVO',      CD_CLASSIFICACAO " &
                "FROM DBO.SRE_REL_OUTRAS_NOTAS_DEVOLUCOES WHERE " & sb_Where1)

            sb_Where1 = String.Empty

            ' Keeps invoice items that some purchase entry with CD_STATUS = 2 names in
            ' CD_NOTA_FATURAMENTO_DEVOLUCAO. The range here applies to the entry date of the
            ' return, not to the emission date of the invoice.
            sb_Where1 =
                "CD_LANCAMENTO IN(SELECT CD_NOTA_FATURAMENTO_DEVOLUCAO FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                "WHERE (CD_STATUS = 2) AND (CD_NOTA_FATURAMENTO_DEVOLUCAO IS NOT NULL) AND (DT_ENTRADA BETWEEN " &
                "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

            ' Client-side cursor, so RecordCount holds the real row count. A server-side cursor
            ' can report -1, which would skip the loop below.
            tb_DadosNotas = New ADODB.Recordset
            With tb_DadosNotas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' State 1 is adStateOpen. A freshly created recordset is closed, so this only
                ' matters when the object is reused.
                If .State = 1 Then .Close()

                ' ISNULL turns missing keys and seller into 0 because each value is spliced as a
                ' bare literal into the next statement. An empty CD_VENDEDOR would leave a gap in
                ' the SELECT list of the INSERT.
                sb_Registro =
                "SELECT ISNULL(CD_ITEM, 0) AS CD_ITEM, ISNULL(CD_LANCAMENTO, 0) AS CD_LANCAMENTO, ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " &
                "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE " & sb_Where1

                Call Abrir_RecordSet(tb_DadosNotas, sb_Registro)

                sb_Registro = String.Empty

                If .RecordCount > 0 Then
                    Do While Not .EOF

                        ' Narrows the return view to one invoice item within the same entry-date
                        ' range. For example, invoice 120, item 3 gives
                        ' (CD_NOTA_FATURAMENTO_DEVOLUCAO = 120) AND (CD_ITEM_DEVOLUCAO = 3) AND
                        ' the date clause. One INSERT runs per returned item.
                        sb_Where1 = "(CD_NOTA_FATURAMENTO_DEVOLUCAO = " & .Fields("CD_LANCAMENTO").Value &
                                    ") AND " &
                                    "(CD_ITEM_DEVOLUCAO = " & .Fields("CD_ITEM").Value &
                                    ") AND " &
                                    "(DT_ENTRADA BETWEEN CONVERT(DATETIME, '" &
                                    Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                                    "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                                    "', 102))"

                        ' Set inside the loop, so the text is rewritten and the form pumped once
                        ' per returned item.
                        frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - NF Compras."
                        Application.DoEvents()

                        ' The seller is taken from the original invoice item and written as a
                        ' literal column value, not read from the return view. Rows are tagged
                        ' 'DVC'. NR_DOCUMENTO fills both document and coupon, VL_TOTAL fills
                        ' VL_TOTAL_PRODUTOS and VL_DESCONTO_RATEADO fills VL_DESCONTO.
                        CnBanco.Execute(
                            "INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, " &
                            "DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                            "CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " &
                            "     CD_VENDEDOR, " &
                            "                    CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, NR_DOCUMENTO, " &
                            "NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, " &
                            "VL_TOTAL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, " &
                            "VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, " &
                            "VL_DESCONTO_ITEM, VL_DESCONTO, " &
                            "         DS_ORIGEM, CD_CLASSIFICACAO) SELECT " &
                            "				                " & Codigo_Usuario &
                            " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, " &
                            "CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                            "CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " &
                            .Fields("CD_VENDEDOR").Value &
                            ", CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                            "	       DT_EMISSAO, NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, " &
                            "NR_PLACA, VL_UNITARIO, VL_TOTAL, " &
                            "	      VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	   " &
                            "VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, " &
                            "VL_DESCONTO_ITEM, VL_DESCONTO_RATEADO, 'DVC',      CD_CLASSIFICACAO " &
                            "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES WHERE " & sb_Where1)

                        .MoveNext()

                    Loop
                End If

                .Close()

                ' tb_DadosNotas is closed and released here and is not used again in this method.
                tb_DadosNotas = Nothing
            End With

            ' Starts from emitted notes with CD_TIPO_DEVOLUCAO = 7 and an emission date in the
            ' range. The clause appended below with AND also requires that a posted purchase entry
            ' within the entry-date range names the note in CD_NOTA_EMITIDA_DEVOLUCAO.
            sb_Where1 = "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                        "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                        "', 102)) AND (CD_TIPO_DEVOLUCAO = 7 )"

            frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - Compras."
            Application.DoEvents()

            'DADOS DEVOLUCOES COMPRAS COM DESTINO
            Dim tb_DadosDev As New ADODB.Recordset

            sb_Where1 =
                sb_Where1 & " AND CD_NOTA IN (SELECT CD_NOTA_EMITIDA_DEVOLUCAO FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                "WHERE (CD_STATUS = 2) AND (CD_NOTA_EMITIDA_DEVOLUCAO IS NOT NULL) AND (DT_ENTRADA BETWEEN " &
                "CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

            With tb_DadosDev
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If .State = 1 Then .Close()

                ' CD_NOTA is aliased to CD_LANCAMENTO so this loop reads the same field names as
                ' the previous one. ISNULL again keeps the spliced literals non-empty.
                sb_Registro =
                "SELECT ISNULL(CD_ITEM, 0) AS CD_ITEM, ISNULL(CD_NOTA, 0) AS CD_LANCAMENTO, ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " &
                "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE " & sb_Where1
                ' Opened directly rather than through Abrir_RecordSet. The client cursor set above
                ' still gives an exact RecordCount.
                .Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                sb_Registro = String.Empty

                If tb_DadosDev.RecordCount > 0 Then
                    Do While Not tb_DadosDev.EOF

                        ' Matches the return entries on emitted note and item, within the same
                        ' entry-date range as before.
                        sb_Where1 = "(CD_NOTA_EMITIDA_DEVOLUCAO = " & tb_DadosDev.Fields("CD_LANCAMENTO").Value &
                                    ") AND " &
                                    "(CD_ITEM_DEVOLUCAO = " & tb_DadosDev.Fields("CD_ITEM").Value &
                                    ") AND " &
                                    "(DT_ENTRADA BETWEEN CONVERT(DATETIME, '" &
                                    Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " &
                                    "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                                    "', 102))"

                        frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - NF Compras."
                        Application.DoEvents()

                        ' Same shape as the 'DVC' insert, but tagged 'DON', and NR_CUPOM_FISCAL
                        ' takes CD_NOTA_EMITIDA_DEVOLUCAO instead of the document number.
                        CnBanco.Execute(
                            "INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO,          CD_ID_ITEM, X_DEVOLUCAO, CD_STATUS, " &
                            "DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, " &
                            "CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " &
                            "     CD_VENDEDOR, " &
                            "                    CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, NR_DOCUMENTO, " &
                            "NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_QUANTIDADE_PESO,        NR_PLACA, VL_UNITARIO, " &
                            "VL_TOTAL_PRODUTOS, VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBSTITUICAO, " &
                            "VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, " &
                            "VL_DESCONTO_ITEM, VL_DESCONTO, " &
                            "         DS_ORIGEM, CD_CLASSIFICACAO) SELECT " &
                            "				                " & Codigo_Usuario &
                            " , CD_ID,      1,           CD_STATUS, DS_STATUS, CD_FORNECEDOR_PRINCIPAL, DS_SITTRIBUTARIA, " &
                            "CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " &
                            tb_DadosDev.Fields("CD_VENDEDOR").Value &
                            ", CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " &
                            "	       DT_EMISSAO, NR_DOCUMENTO, CD_NOTA_EMITIDA_DEVOLUCAO,    NR_QUANTIDADE, NR_QUANTIDADE * NR_INDICE, " &
                            "NR_PLACA, VL_UNITARIO, VL_TOTAL, " &
                            "	      VL_BASE_ICMS, VL_ICMS, VL_ICMS_SUBST, 	   " &
                            "VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, AL_ICMS, AL_IPI, VL_IPI, DS_OBS, " &
                            "VL_DESCONTO_ITEM, VL_DESCONTO_RATEADO, 'DON',      CD_CLASSIFICACAO " &
                            "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES WHERE " & sb_Where1)

                        .MoveNext()

                    Loop
                End If

                .Close()

                tb_DadosDev = Nothing
            End With

            ' The file name is stamped with the server date-time. Slashes are replaced because
            ' they would act as path separators inside a file name.
            ds_DataHora = Busca_DataHora_Servidor(1)
            ds_DataHora = Replace(ds_DataHora, "/", "_")

            ' Shape: Ds_Caminho_Padrao, then Reducao_Z__, initial date, --, final date, ___ and
            ' the stamp, then .txt. Ds_Caminho_Padrao is joined as is, so it must already end with
            ' a path separator.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Reducao_Z__" & Dt_Inicial & "--" & Dt_Final & "___" & ds_DataHora & ".txt"

            ' An existing file with the same name is deleted first, so it is replaced, not
            ' appended to.
            If File.Exists(Ds_Nome_Arquivo) Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            ' CreateText writes UTF-8 text. From here on SW must be closed on every way out, and
            ' the no-data branch, the success path and the Catch block each do so.
            SW = File.CreateText(Ds_Nome_Arquivo)

            ' The recordsets are prepared once and reopened for each printer, reduction and
            ' material. Each must be closed before its next Open, because ADO will not open a
            ' recordset that is already open.
            tb_Empresas = New ADODB.Recordset
            With tb_Empresas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            tb_DadosFat = New ADODB.Recordset
            With tb_DadosFat
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            tb_DadosItens = New ADODB.Recordset
            With tb_DadosItens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            tb_Tributacao = New ADODB.Recordset
            With tb_Tributacao
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            tb_Aliquota = New ADODB.Recordset
            With tb_Aliquota
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Empty boxes add no filter, and a non-numeric entry makes CLng throw. These filters
            ' limit only the printer list. The reduction, product and document queries below
            ' filter by printer and reduction alone, and all by this user's rows.
            sb_Sql = " WHERE (CD_USUARIO = " & Codigo_Usuario & ")"
            If Trim(txt_Empresa.Text).Length > 0 Then
                sb_Sql = sb_Sql & " AND (CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
            End If

            If Trim(txt_Filial.Text).Length > 0 Then
                sb_Sql = sb_Sql & " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
            End If

            With tb_Empresas
                ' One row per printer among this user's rows, with MAX choosing one description
                ' when rows disagree. Ordering by code fixes the order of printers in the file.
                sb_Registro = "SELECT CD_IMPRESSORA, MAX(DS_IMPRESSORA) DESC_IMPRESSORA FROM SRE_TMP_FATURAMENTO " & sb_Sql & " GROUP BY CD_IMPRESSORA ORDER BY CD_IMPRESSORA"
                .Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then

                    ' One progress step per printer.
                    Progress_Bar.Maximum = .RecordCount

                    ' Type 0 lines document the fields of each record type. There is no type 6 and
                    ' no header for type 100. Within each reduction, types 7 and 8 are written
                    ' after types 9 and 10.
                    sb_Linha = "|0|1|CODIGO_IMPRESSORA|NOME_IMPRESSORA|"
                    sb_Linha = sb_Linha & vbCrLf & "|0|2|CODIGO_DA_REDUCAO_Z|DATA_MOVIMENTO|VENDA_LIQUIDA_REDUCAO_Z|"
                    sb_Linha = sb_Linha & vbCrLf & "|0|3|CODIGO_MATERIAL_MOVIMENTADO|DESCRICAO_MATERIAL_MOVIMENTADO|"
                    sb_Linha = sb_Linha & vbCrLf &
                               "|0|4|FILIAL|DOCUMENTO|DATA_EMISSAO|COD_CLIENTE - NOME_CLIENTE|QUANTIA_PRODUTOS|SOMA_VALOR_PRODUTOS|ALIQ.ICMS|VL_ICMS|VL_ICMS_SUBSTITUICAO|VALOR_TOTAL_ITEM|"
                    sb_Linha = sb_Linha & vbCrLf &
                               "|0|5|SOMA_QUANTIA_PRODUTOS_NOTAS|SOMA_VALOR_PRODUTOS|SOMA_AL.ICMS|SOMA_VL.ICMS|SOMA_VL_SUBSTITUICAO_ICMS|SOMA_ITENS|"
                    sb_Linha = sb_Linha & vbCrLf & "|0|7|VALOR_DE_ALIQUOTA_REDUCAO|TOTAL_AGRUPADO_PELA_ALIQUOTA|"
                    sb_Linha = sb_Linha & vbCrLf & "|0|8|TOTAL_VALOR_ITENS_POR_ALIQUOTAS|"
                    sb_Linha = sb_Linha & vbCrLf &
                               "|0|9|TOTAL_QUANTIDADE_DA_REDUCAO|TOTAL_VALOR_ITENS_REDUCAO|VALOR_VENDA_LIQUIDA_REDUCAO|"
                    sb_Linha = sb_Linha & vbCrLf & "|0|10|DIFERENCA LIQUIDO_REDUCAO_Z - TOTAL_NOTAS_FISCAIS|"
                    SW.WriteLine(sb_Linha)

                Else
                    ' No printer rows. The file has been created but nothing has been written to
                    ' it, and it stays on disk after SW.Close.
                    .Close()

                    Call Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", vbInformation, "Mivorio Empresarial")
                    SW.Close()
                    Exit Sub
                End If

                ' Rewinds after the RecordCount check so the loop starts at the first printer.
                .MoveFirst()

                Do While Not .EOF

                    ' Type 1: printer code and printer name.
                    sb_Linha = "|1|" & .Fields("CD_IMPRESSORA").Value & "|" & .Fields("DESC_IMPRESSORA").Value & "|"
                    SW.WriteLine(sb_Linha)

                    ' Reductions of this printer. The company and branch boxes do not narrow this
                    ' query. Rows with a NULL CD_REDUCAO_Z form a group of their own.
                    sb_Registro =
                    " SELECT CD_REDUCAO_Z, MAX(DT_MOVIMENTO_REDUCAO_Z) DT_MOV_Z, " &
                    "MAX(VL_VENDA_LIQUIDA_REDUCAO_Z )  VL_VENDA_LIQ_Z " &
                    "FROM SRE_TMP_FATURAMENTO " &
                    "WHERE CD_IMPRESSORA =  " & tb_Empresas.Fields("CD_IMPRESSORA").Value & " AND CD_USUARIO = " & Codigo_Usuario &
                    " " &
                    "GROUP BY CD_REDUCAO_Z " &
                    "ORDER BY CD_REDUCAO_Z ASC"
                    ' At least one row comes back, because the printer itself came from this
                    ' user's rows; MoveFirst below would raise an error on an empty recordset.
                    tb_DadosFat.Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    ' LOOP REDUÇÃO Z QUE COMANDA A SEGUNDA LINHA DO ARQUIVO

                    tb_DadosFat.MoveFirst()

                    Do While Not tb_DadosFat.EOF

                        ' Type 2: reduction code, movement date and the net sale stored for the
                        ' reduction, each written with the default string form of its value.
                        sb_Linha = "|2|" & tb_DadosFat.Fields("CD_REDUCAO_Z").Value & "|" &
                                   tb_DadosFat.Fields("DT_MOV_Z").Value &
                                   "|" & tb_DadosFat.Fields("VL_VENDA_LIQ_Z").Value & "|"
                        SW.WriteLine(sb_Linha)

                        ' A NULL code reads as an empty string through ToString. Since '=' never
                        ' matches NULL in SQL, that group is selected with IS NULL instead.
                        If Trim(tb_DadosFat.Fields("CD_REDUCAO_Z").Value.ToString).Length < 1 Then
                            sb_CodReducao = " AND CD_REDUCAO_Z IS NULL "
                        Else
                            sb_CodReducao = "AND CD_REDUCAO_Z = " & tb_DadosFat.Fields("CD_REDUCAO_Z").Value & " "
                        End If

                        ' Reduction-level totals restart here. vl_TotDif is only ever set to zero,
                        ' so it adds nothing to the file totals.
                        vl_TotalQuantia = Decimal.Zero
                        vl_SubTotalST = Decimal.Zero
                        vl_TotDif = Decimal.Zero
                        vl_TotReducao = Decimal.Zero
                        vl_TotValIt = Decimal.Zero
                        vl_TotValorItensRedu = Decimal.Zero

                        ' Materials sold under this printer and reduction; each gets one type 3
                        ' line, then its document lines.
                        sb_Registro =
                            " SELECT CD_MATERIAL, MAX(DS_MATERIAL) DESC_MATERIAL FROM SRE_TMP_FATURAMENTO WHERE CD_IMPRESSORA = " &
                            tb_Empresas.Fields("CD_IMPRESSORA").Value & " AND CD_USUARIO = " & Codigo_Usuario & sb_CodReducao &
                            " GROUP BY CD_MATERIAL ORDER BY CD_MATERIAL "
                        tb_DadosItens.Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)


                        ' LOOP DOS ITENS POR MATERIAIS

                        tb_DadosItens.MoveFirst()

                        Do While Not tb_DadosItens.EOF

                            ' Material-level totals restart for each material.
                            vl_Quantia = Decimal.Zero
                            vl_TotalGeral1 = Decimal.Zero
                            vl_TotalGeral2 = Decimal.Zero
                            vl_TotalAliquota = Decimal.Zero
                            vl_TotalSubsTrib = Decimal.Zero
                            vl_TotVLiq = Decimal.Zero

                            'AQUI COMANDA A TERCEIRA LINHA

                            sb_Linha = "|3|" & tb_DadosItens.Fields("CD_MATERIAL").Value & "|" &
                                       tb_DadosItens.Fields("DESC_MATERIAL").Value
                            ' Unlike types 1 and 2, the type 3 line has no closing pipe.
                            SW.WriteLine(sb_Linha)

                            ' One row per branch and document for this material. ALI_ICMS is the
                            ' sum of the rates of every row in the group, so two rows at 18 give
                            ' 36. The freight, insurance, IPI, charge and discount sums feed the
                            ' net value below.
                            sb_Registro = " SELECT CD_FILIAL, NR_DOCUMENTO,  " &
                                          "MAX(DT_EMISSAO) DATA_EMISSAO,  " &
                                          "MAX(CD_CLIENTE) CD_CLI,  " &
                                          "MAX(DS_CLIENTE) DESC_CLI, " &
                                          "SUM(NR_QUANTIDADE) QUANTIA, " &
                                          "SUM(VL_TOTAL_PRODUTOS) VALOR_TOTAL_PRODS,  " &
                                          "SUM(AL_ICMS) ALI_ICMS,  " &
                                          "SUM(VL_ICMS) VALOR_ICMS, " &
                                          "SUM(VL_ICMS_SUBSTITUICAO) VALOR_ICMS_SUBST,  " &
                                          "SUM(VL_FRETE) VALOR_FRETE, " &
                                          "SUM(VL_SEGURO) VALOR_SEGURO,  " &
                                          "SUM(VL_IPI) VALOR_IPI,  " &
                                          "SUM(VL_OUTRAS) VALOR_OUTRAS, " &
                                          " SUM(VL_ACRESCIMO_ITEM) VALOR_ACRESCIMO_ITEM, " &
                                          " SUM(VL_ACRESCIMO_RATEADO) VALOR_ACRESCIMO_RATEADO, " &
                                          " SUM(VL_DESCONTO) VALOR_DESCONTO, " &
                                          " SUM(VL_DESCONTO_ITEM) VALOR_DESCONTO_ITEM, " &
                                          " MAX(DS_ORIGEM) DESC_ORIGEM, " &
                                          " SUM(VL_DESCONTO_RETENCOES) VALOR_DESCONTO_RETENCOES " &
                                          " FROM SRE_TMP_FATURAMENTO WHERE CD_IMPRESSORA = " &
                                          tb_Empresas.Fields("CD_IMPRESSORA").Value & " AND CD_USUARIO = " & Codigo_Usuario & " " & sb_CodReducao &
                                          " AND CD_MATERIAL =  " & tb_DadosItens.Fields("CD_MATERIAL").Value &
                                          "" &
                                          " GROUP BY CD_FILIAL, NR_DOCUMENTO"
                            ' Opened once per material and closed after that material's type 5
                            ' line.
                            tb_Tributacao.Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                            tb_Tributacao.MoveFirst()

                            ' AQUI COMANDA A QUARTA LINHA DO ARQUIVO

                            Do While Not tb_Tributacao.EOF

                                ' Type 4 fields follow the order of its type 0 header. Client code
                                ' and name share one field, joined by a hyphen.
                                sb_Linha = "|4|"
                                sb_Linha = sb_Linha & tb_Tributacao.Fields("CD_FILIAL").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("NR_DOCUMENTO").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("DATA_EMISSAO").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("CD_CLI").Value & "-" &
                                           tb_Tributacao.Fields("DESC_CLI").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("QUANTIA").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("VALOR_TOTAL_PRODS").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("ALI_ICMS").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("VALOR_ICMS").Value
                                sb_Linha = sb_Linha & "|"

                                sb_Linha = sb_Linha & tb_Tributacao.Fields("VALOR_ICMS_SUBST").Value
                                sb_Linha = sb_Linha & "|"

                                ' Only non-PDV rows add ICMS substitution to the net value. For
                                ' example, products 100, item discount 5, item surcharge 1,
                                ' discount 2 and ST 10 give 104 for a non-PDV document and 94 for
                                ' a PDV one.
                                If tb_Tributacao.Fields("DESC_ORIGEM").Value <> "PDV" Then
                                    vl_ValorLiquido = tb_Tributacao.Fields("VALOR_ICMS_SUBST").Value +
                                                      tb_Tributacao.Fields("VALOR_FRETE").Value +
                                                      tb_Tributacao.Fields("VALOR_SEGURO").Value +
                                                      tb_Tributacao.Fields("VALOR_IPI").Value +
                                                      tb_Tributacao.Fields("VALOR_OUTRAS").Value +
                                                      tb_Tributacao.Fields("VALOR_ACRESCIMO_ITEM").Value +
                                                      tb_Tributacao.Fields("VALOR_ACRESCIMO_RATEADO").Value -
                                                      tb_Tributacao.Fields("VALOR_DESCONTO").Value -
                                                      tb_Tributacao.Fields("VALOR_DESCONTO_RETENCOES").Value
                                Else
                                    vl_ValorLiquido = tb_Tributacao.Fields("VALOR_FRETE").Value +
                                                      tb_Tributacao.Fields("VALOR_SEGURO").Value +
                                                      tb_Tributacao.Fields("VALOR_IPI").Value +
                                                      tb_Tributacao.Fields("VALOR_OUTRAS").Value +
                                                      tb_Tributacao.Fields("VALOR_ACRESCIMO_ITEM").Value +
                                                      tb_Tributacao.Fields("VALOR_ACRESCIMO_RATEADO").Value -
                                                      tb_Tributacao.Fields("VALOR_DESCONTO").Value -
                                                      tb_Tributacao.Fields("VALOR_DESCONTO_RETENCOES").Value
                                End If

                                ' Both branches finish with the product total minus the item
                                ' discount. The result is the last field of the type 4 line.
                                vl_ValorLiquido = vl_ValorLiquido +
                                                  tb_Tributacao.Fields("VALOR_TOTAL_PRODS").Value -
                                                  tb_Tributacao.Fields("VALOR_DESCONTO_ITEM").Value

                                sb_Linha = sb_Linha & vl_ValorLiquido & "|"

                                SW.WriteLine(sb_Linha)

                                ' Material-level sums: vl_TotalGeral1 collects product totals and
                                ' vl_TotalAliquota collects ICMS values, not rates.
                                vl_Quantia = vl_Quantia + tb_Tributacao.Fields("QUANTIA").Value
                                vl_TotalGeral1 = vl_TotalGeral1 + tb_Tributacao.Fields("VALOR_TOTAL_PRODS").Value
                                vl_TotalAliquota = vl_TotalAliquota + tb_Tributacao.Fields("VALOR_ICMS").Value
                                vl_TotalSubsTrib = vl_TotalSubsTrib + tb_Tributacao.Fields("VALOR_ICMS_SUBST").Value
                                vl_TotVLiq = vl_TotVLiq + vl_ValorLiquido

                                tb_Tributacao.MoveNext()

                            Loop

                            ' Rolls material totals into the reduction. vl_SubTotalST takes
                            ' product totals, vl_TotReducao takes ICMS, vl_TotValorItensRedu takes
                            ' ICMS substitution and vl_TotValIt takes net values.
                            vl_TotalQuantia = vl_TotalQuantia + vl_Quantia
                            vl_SubTotalST = vl_SubTotalST + vl_TotalGeral1
                            vl_TotReducao = vl_TotReducao + vl_TotalAliquota
                            vl_TotValorItensRedu = vl_TotValorItensRedu + vl_TotalSubsTrib
                            vl_TotValIt = vl_TotValIt + vl_TotVLiq

                            ' Type 5: the third field comes from vl_TotalGeral2, which this method
                            ' only ever sets to zero, so it is always written as 0.
                            sb_Linha = "|5|" & vl_Quantia & "|" & vl_TotalGeral1 & "|" & vl_TotalGeral2 & "|" &
                                       vl_TotalAliquota & "|" & vl_TotalSubsTrib & "|" & vl_TotVLiq & "|"
                            SW.WriteLine(sb_Linha)

                            ' Must be closed before the next material reopens tb_Tributacao.
                            tb_Tributacao.Close()

                            tb_DadosItens.MoveNext()

                        Loop

                        'AQUI COMANDA A PENULTIMA LINHA
                        sb_Linha = "|9|" & vl_TotalQuantia & "|" & vl_SubTotalST & "|" & vl_TotReducao & "|" &
                                   vl_TotValorItensRedu & "|" & vl_TotValIt & "|" & tb_DadosFat.Fields("VL_VENDA_LIQ_Z").Value
                        ' Type 9 ends with the reduction's stored net sale and no closing pipe.
                        ' These lines add the reduction totals into the file totals. Field 3 of
                        ' the type 100 line stays 0 because vl_TotDif never changes from zero.
                        vl_TotalGeralArquivo = vl_TotalGeralArquivo + vl_TotalQuantia
                        vl_TotalGeral2Arquivo = vl_TotalGeral2Arquivo + vl_SubTotalST
                        vl_TotalGeral3Arquivo = vl_TotalGeral3Arquivo + vl_TotDif
                        vl_TotValItemArquivo = vl_TotValItemArquivo + vl_TotReducao
                        vl_TotValReducaoArquivo = vl_TotValReducaoArquivo + vl_TotValorItensRedu
                        vl_ValorLiquidoArquivo = vl_ValorLiquidoArquivo + vl_TotValIt
                        SW.WriteLine(sb_Linha)

                        'AQUI COMANDA A ULTIMA LINHA
                        sb_Linha = "|10|" & tb_DadosFat.Fields("VL_VENDA_LIQ_Z").Value - vl_TotValIt
                        ' The type 10 value is the stored net sale of the reduction minus the
                        ' summed net values of its documents. Subtraction binds tighter than &, so
                        ' the number is computed before it is joined. For example, 1000 minus 994
                        ' gives |10|6, with no closing pipe.
                        SW.WriteLine(sb_Linha)

                        ' LOOP TOTALIZACAO ITENS POR ALIQUOTA ICMS

                        sb_Registro =
                            "	SELECT DS_ORIGEM, AL_ICMS, case DS_ORIGEM " &
                            " WHEN 'PDV' THEN  " &
                            " ( " &
                            "( SUM(VL_FRETE) +  " &
                            " SUM(VL_SEGURO) +  " &
                            " SUM(VL_IPI) +  " &
                            " SUM(VL_OUTRAS) +  " &
                            " SUM(VL_ACRESCIMO_ITEM) +  " &
                            " SUM(VL_ACRESCIMO_RATEADO) -  " &
                            " SUM(VL_DESCONTO) -  " &
                            " SUM(VL_DESCONTO_RETENCOES) " &
                            ")  " &
                            " + SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) " &
                            ") " &
                            " ELSE " &
                            " (" &
                            "( SUM(VL_ICMS_SUBSTITUICAO) + " &
                            "	SUM(VL_FRETE) +   " &
                            " SUM(VL_SEGURO) +   " &
                            " SUM(VL_IPI) + " &
                            "  SUM(VL_OUTRAS) + " &
                            "	SUM(VL_ACRESCIMO_ITEM) +  " &
                            " SUM(VL_ACRESCIMO_RATEADO) -  " &
                            " SUM(VL_DESCONTO) -   " &
                            " SUM(VL_DESCONTO_RETENCOES)" &
                            ") 	" &
                            "+ SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) " &
                            ") " &
                            " END as VALOR_IT " &
                            " FROM SRE_TMP_FATURAMENTO " &
                            " WHERE CD_IMPRESSORA = " & tb_Empresas.Fields("CD_IMPRESSORA").Value & " AND CD_USUARIO = " & Codigo_Usuario & sb_CodReducao &
                            "  GROUP BY AL_ICMS, DS_ORIGEM "
                        ' Groups this reduction's rows by ICMS rate and origin, computing in SQL
                        ' the same PDV and non-PDV net formula used for the type 4 lines. One rate
                        ' can therefore appear on two type 7 lines, one per origin.
                        tb_Aliquota.Open(sb_Registro, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                        ' Rows exist here because the reduction group itself came from these rows.
                        tb_Aliquota.MoveFirst()

                        ' Sum of VALOR_IT over all type 7 lines of this reduction, written as the
                        ' type 8 line.
                        vl_Aliq = Decimal.Zero

                        Do While Not tb_Aliquota.EOF

                            sb_Linha = "|7|"
                            sb_Linha = sb_Linha & tb_Aliquota.Fields("AL_ICMS").Value
                            sb_Linha = sb_Linha & "|"
                            sb_Linha = sb_Linha & tb_Aliquota.Fields("VALOR_IT").Value
                            sb_Linha = sb_Linha & "|"

                            SW.WriteLine(sb_Linha)

                            vl_Aliq = vl_Aliq + tb_Aliquota.Fields("VALOR_IT").Value

                            tb_Aliquota.MoveNext()

                        Loop

                        sb_Linha = "|8|" & vl_Aliq & "|"

                        SW.WriteLine(sb_Linha)

                        ' Both are closed before the next reduction reopens them. tb_DadosItens
                        ' stays open until here even though its loop ended earlier.
                        tb_Aliquota.Close()
                        tb_DadosItens.Close()

                        tb_DadosFat.MoveNext()

                    Loop

                    ' Progress advances once per printer, after all its reductions are written.
                    Me.Progress_Bar.Value += 1
                    ' Closed per printer so the next printer's reduction query can reopen it.
                    tb_DadosFat.Close()

                    .MoveNext()

                Loop

                .Close()
            End With

            ' AQUI COMANDA A ULTIMA LINHA DO ARQUVO
            sb_Linha = "|100|" & vl_TotalGeralArquivo & "|" & vl_TotalGeral2Arquivo & "|" & vl_TotalGeral3Arquivo & "|" & vl_TotValItemArquivo & "|" & vl_TotValReducaoArquivo & "|" & vl_ValorLiquidoArquivo & "|"
            ' Type 100 closes the file with totals over every reduction of every printer:
            ' quantity, product total, 0, ICMS, ICMS substitution and net value.
            SW.WriteLine(sb_Linha)

            dt_FimGeracao = Now

            ' Elapsed time covers the whole run, including the temporary-table fill, since the
            ' start time was taken at the top.
            ts_Decorrido = dt_FimGeracao.Subtract(dt_InicioGeracao)

            ' On success the indicator ends and the message is shown before the log entries are
            ' added and the file is closed.
            Call Loading_Fim()
            MsgBox("Processo Concluído Com Sucesso.", vbInformation, "Mivorio Empresarial")

            ' Mensagens de LogTreeview para arquivo gerado                 
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            ' Six decimals of TotalSeconds, written with the current culture's decimal separator.
            TreeView.Nodes.Add("Tempo decorrido: " & ts_Decorrido.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Closing flushes buffered lines to disk, so the file may be incomplete until this
            ' call.
            SW.Close()
        Catch v_er As Exception
            ' The writer is still Nothing if the failure came before the file was created, for
            ' example during the temporary-table inserts.
            If SW IsNot Nothing Then SW.Close()
            Call Loading_Fim()
            ' The error text goes to Trata_Erros along with this method's name and the form name.
            Call Trata_Erros(v_er.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
