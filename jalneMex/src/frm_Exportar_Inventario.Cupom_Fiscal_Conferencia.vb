' Builds a pipe-delimited text report of point-of-sale coupon sales per material, followed by a
' section for returns, for the period, company and branch typed into the form.
' Cupom_Fiscal_Conferencia first clears the current user's rows from three temporary tables on
' CnBanco. It then fills them with INSERT…SELECT statements from sales, services and return
' sources. Next it reads those rows back grouped by material and by document and writes header,
' detail, subtotal and total lines through one StreamWriter. Status text, a loading indicator, a
' message box and TreeView nodes report progress and the elapsed time. Errors are passed to
' Trata_Erros.
Imports System.IO
Imports ADODB
Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

#Region "Coloracao dos Objetos"

#End Region

#Region "Inicializacao"
#End Region

#Region "Validacao dos Filtros"

#End Region

#Region "Gera Arquivos"

    ''' <summary>
    ''' Runs the whole export in one pass and depends on this order: delete the user's temporary
    ''' rows, insert sales and services, insert the three kinds of returns, write the sales section,
    ''' then write the returns section. txt_DtInicial and txt_DtFinal must hold text that CDate can
    ''' parse, and txt_Empresa and txt_Filial must be empty or numeric. Any exception in these
    ''' conversions or in a SQL call jumps to the Catch block.
    ''' </summary>
    Public Sub Cupom_Fiscal_Conferencia()

        ' Declared outside the Try so the Catch block can still close the writer when the failure
        ' comes after the file was created. It stays Nothing if the failure comes before that
        ' point.
        Dim NewFile As System.IO.StreamWriter = Nothing

        Try

            ' Loading_Fim is called on the empty-result exit, on the normal end and in the Catch,
            ' so each path that leaves after this call closes the loading indicator again.
            Call Loading_Inicia()

            ' Hora de Inicio
            Static H_Inicio As DateTime
            ' Static locals keep their storage between calls to this method, but H_Inicio is
            ' reassigned on every run, so the elapsed time always counts from this call.
            H_Inicio = Now()

            ' The DateTime.MinValue initializer runs only once for the life of the form instance.
            ' Every successful run overwrites H_Fim before it is used.
            Static H_Fim As DateTime = DateTime.MinValue

            Dim Tempo As TimeSpan
            Dim linha As String
            Dim sSql As String
            Dim Tx_String As String
            Dim rst_Itens As ADODB.Recordset
            Dim rst_Empresa As ADODB.Recordset
            Dim rst_Itens_Detalhes As ADODB.Recordset
            Dim total_cupons As Decimal
            Dim total_cupons_total As Decimal
            Dim total_Aliq_ICMS As Decimal
            Dim total_Aliq_ICMS_total As Decimal
            Dim total_Base_ICMS As Decimal
            Dim total_Base_ICMS_total As Decimal
            Dim total_ICMS_Acres_Subst As Decimal
            Dim total_ICMS_Acres_Subst_total As Decimal
            Dim total_COFINS As Decimal
            Dim total_COFINS_total As Decimal
            Dim total_PIS As Decimal
            Dim total_PIS_Total As Decimal
            Dim Sql_Inventario As String
            Dim rst_Inventario As ADODB.Recordset
            Dim rst_Inventario_Itens As ADODB.Recordset
            Dim Filtro_Nota_Entrada As String
            Dim Var_File As String
            Dim W_VL_TOTAL_DOCUMENTOS_MATERIAL_DEVOLUCAO As Decimal

            ' Assigning Nothing to a TimeSpan gives its default value, a zero duration. Tempo
            ' keeps that value until the subtraction near the end.
            Tempo = Nothing

            ' Resets the progress bar for this run. Maximum is later set to the number of
            ' materials in each section.
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            linha = String.Empty
            sSql = String.Empty
            Tx_String = String.Empty
            Sql_Inventario = String.Empty
            Filtro_Nota_Entrada = String.Empty

            ' The totals come in two tiers. The plain names hold one material's subtotal and are
            ' zeroed at the start of each material. The *_total names hold the section's grand
            ' total.
            total_cupons = 0
            total_Base_ICMS = 0
            total_Aliq_ICMS = 0
            total_ICMS_Acres_Subst = 0
            total_PIS = 0
            total_COFINS = 0
            total_cupons_total = 0
            total_Base_ICMS_total = 0
            total_Aliq_ICMS_total = 0
            total_ICMS_Acres_Subst_total = 0
            total_PIS_Total = 0
            total_COFINS_total = 0

            ' Removes only the rows tagged with Codigo_Usuario, so another user's run on the same
            ' tables is not touched. The third table is cleared here even though this method never
            ' inserts into it.
            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO_DEVOLUCOES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            CnBanco.Execute("DELETE FROM DBO.TMP_FATURAMENTO_CARTEIRA_FORMA_PAGAMENTO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            ' Shared WHERE body for both PDV inserts. It keeps rows with a positive launch code,
            ' the report flag set to 1, status 2, and an emission date within the typed range,
            ' with both ends included by BETWEEN. The dates are reformatted as yyyy-MM-dd text so
            ' the literal does not follow the client's display format, but CDate still parses the
            ' text boxes with the current culture.
            Sql_Inventario = " (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FATURAMENTO = 1) " &
                             " AND (CD_STATUS = 2) AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                             " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) "

            ' The branch filter is nested inside the company check. A branch typed without a
            ' company is ignored, so all branches of all companies are included. Text made only of
            ' spaces counts as empty because of Trim.
            If Trim(txt_Empresa.Text).Length > 0 Then

                Sql_Inventario = Sql_Inventario & " AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"

                If Trim(txt_Filial.Text).Length > 0 Then
                    Sql_Inventario = Sql_Inventario & " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Vendas PDV/ECF."
            ' DoEvents lets the status label repaint before the long blocking Execute call that
            ' follows.
            Application.DoEvents()

            ' Copies PDV sales items into TMP_FATURAMENTO under the current user. Columns map by
            ' position: DT_ENTREGA takes DT_CUPOM_FISCAL, both NR_DOCUMENTO and NR_CUPOM_FISCAL
            ' take the coupon number, NR_QUANTIDADE_PESO is NR_QUANTIDADE * NR_INDICE (for example
            ' 3 units with index 1.5 give 4.5), NR_PLACA is empty, and freight, insurance and
            ' other charges are 0. DS_ORIGEM is 'PDV', which later selects the PDV branch of the
            ' document value formula.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO, " &
                                " CD_ID_ITEM, " &
                                " CD_CONVENIO_LANCAMENTO, " &
                                " CD_STATUS, DS_STATUS, " &
                                " CD_FORNECEDOR_PRINCIPAL, " &
                                " DS_SITTRIBUTARIA, " &
                                " CD_LANCAMENTO, " &
                                " CD_ITEM, " &
                                " CD_EMPRESA, CD_FILIAL, " &
                                " CD_MATERIAL, " &
                                " DS_SUBGRUPO, " &
                                " DS_GRUPO, " &
                                " CD_CME, " &
                                " CD_CLIENTE, CD_VENDEDOR, " &
                                " CD_TRANSPORTADOR, " &
                                " CD_CARTEIRA, " &
                                " CD_FORMA_PAGAMENTO, " &
                                " DS_MATERIAL, " &
                                " DS_UNIDADE, " &
                                " DS_CFOP, " &
                                " DS_NATUREZA_OPERACAO, " &
                                " DT_EMISSAO, DT_ENTREGA, " &
                                " NR_DOCUMENTO, " &
                                " NR_CUPOM_FISCAL, " &
                                " NR_QUANTIDADE, " &
                                " NR_QUANTIDADE_PESO, " &
                                " NR_PLACA, " &
                                " VL_UNITARIO, " &
                                " VL_TOTAL_PRODUTOS, " &
                                " VL_ACRESCIMO_RATEADO, " &
                                " VL_ACRESCIMO_ITEM, " &
                                " VL_ULTIMA_COMPRA, " &
                                " VL_CUSTO_MEDIO, " &
                                " VL_CUSTO_REPOSICAO, " &
                                " VL_COMISSAO, " &
                                " PR_COMISSAO, " &
                                " VL_BASE_ICMS, " &
                                " AL_ICMS, " &
                                " VL_ICMS, " &
                                " VL_ICMS_SUBSTITUICAO, " &
                                " VL_PIS, " &
                                " VL_COFINS, " &
                                " VL_FRETE, " &
                                " VL_SEGURO, " &
                                " VL_OUTRAS, " &
                                " VL_DESCONTO, " &
                                " VL_DESCONTO_ITEM, " &
                                " CD_REDUCAO_Z, " &
                                " DT_MOVIMENTO_REDUCAO_Z, " &
                                " DT_REDUCAO_Z, " &
                                " HR_REDUCAO_Z, " &
                                " VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                                " CD_IMPRESSORA, " &
                                " PR_LUCRO_CALCULADO, " &
                                " VL_MARGEM_CALCULADA, " &
                                " PR_MARGEM_CALCULADA, " &
                                " X_PROMOCAO, " &
                                " DS_ENTIDADE_PDV, " &
                                " NR_CPFCNPJ_ENTIDADE_PDV, " &
                                " CD_NOME_PROMOCAO, " &
                                " DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                " DS_ORIGEM, " &
                                " VL_IPI_ACRESCIMO, " &
                                " CD_CLASSIFICACAO" &
                                ") " &
                                "SELECT " &
                                    Codigo_Usuario & " , " &
                                    "CD_ID, " &
                                    "CD_CONVENIO_LANCAMENTO, " &
                                    "CD_STATUS, " &
                                    "DS_STATUS, " &
                                    "CD_FORNECEDOR_PRINCIPAL, " &
                                    "DS_SITTRIBUTARIA, " &
                                    "CD_LANCAMENTO, " &
                                    "CD_ITEM, " &
                                    "CD_EMPRESA, CD_FILIAL, " &
                                    "CD_MATERIAL, " &
                                    "DS_SUBGRUPO, " &
                                    "DS_GRUPO, " &
                                    "CD_CME, " &
                                    "CD_CLIENTE, CD_VENDEDOR, " &
                                    "CD_TRANSPORTADOR, " &
                                    "CD_CARTEIRA, " &
                                    "CD_FORMA_PAGAMENTO, " &
                                    "DS_MATERIAL, " &
                                    "DS_UNIDADE, " &
                                    "DS_CFOP, " &
                                    "DS_NATUREZA, " &
                                    "DT_EMISSAO, DT_CUPOM_FISCAL, " &
                                    "NR_CUPOM_FISCAL, " &
                                    "NR_CUPOM_FISCAL, " &
                                    "NR_QUANTIDADE, " &
                                    "NR_QUANTIDADE * NR_INDICE, " &
                                    "'', " &
                                    "VL_UNITARIO, " &
                                    "VL_TOTAL, " &
                                    "VL_ACRESCIMO_RATEADO, " &
                                    "VL_ACRESCIMO_ITEM, " &
                                    "VL_ULTIMA_COMPRA, " &
                                    "VL_CUSTO_MEDIO, " &
                                    "VL_CUSTO_REPOSICAO, " &
                                    "VL_COMISSAO, " &
                                    "PR_COMISSAO, " &
                                    "VL_BASE_ICMS, " &
                                    "AL_ICMS, " &
                                    "VL_ICMS, " &
                                    "VL_ICMS_SUBST, " &
                                    "VL_PIS, " &
                                    "VL_COFINS, " &
                                    "0, " &
                                    "0, " &
                                    "0, " &
                                    "VL_DESCONTO, " &
                                    "VL_DESCONTO_ITEM, " &
                                    "CD_REDUCAO_Z, " &
                                    "DT_MOVIMENTO_REDUCAO_Z, " &
                                    "DT_REDUCAO_Z, " &
                                    "HR_REDUCAO_Z, " &
                                    "VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                                    "CD_IMPRESSORA, " &
                                    "PR_LUCRO_CALCULADO, " &
                                    "VL_MARGEM_CALCULADA, " &
                                    "PR_MARGEM_CALCULADA, " &
                                    "X_PROMOCAO, " &
                                    "DS_ENTIDADE_PDV, " &
                                    "NR_CPFCNPJ_ENTIDADE_PDV, " &
                                    "CD_NOME_PROMOCAO, " &
                                    "DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                    "'PDV', " &
                                    "VL_IPI_ACRESCIMO, " &
                                    "CD_CLASSIFICACAO " &
                                "FROM DBO.SRE_REL_FATURAMENTO_PDV " &
                                "WHERE (" & Sql_Inventario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Serviços PDV."
            Application.DoEvents()

            ' Same mapping for PDV service items, with the ISS rate, base and value added.
            ' DS_SITTRIBUTARIA, the profit and margin fields, X_PROMOCAO and VL_IPI_ACRESCIMO are
            ' left out of the column list. These rows are also tagged 'PDV', so in the report they
            ' are grouped and valued together with the sales items of the same material and
            ' document.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO(CD_USUARIO, " &
                                " CD_ID_ITEM, " &
                                " CD_CONVENIO_LANCAMENTO, " &
                                " CD_STATUS, DS_STATUS, " &
                                " CD_FORNECEDOR_PRINCIPAL, " &
                                " CD_LANCAMENTO, " &
                                " CD_ITEM, " &
                                " CD_EMPRESA, CD_FILIAL, " &
                                " CD_MATERIAL, " &
                                " DS_SUBGRUPO, " &
                                " DS_GRUPO, " &
                                " CD_CME, " &
                                " CD_CLIENTE, CD_VENDEDOR, " &
                                " CD_TRANSPORTADOR, " &
                                " CD_CARTEIRA, " &
                                " CD_FORMA_PAGAMENTO, " &
                                " DS_MATERIAL, " &
                                " DS_UNIDADE, " &
                                " DS_CFOP, " &
                                " DS_NATUREZA_OPERACAO, " &
                                " DT_EMISSAO, DT_ENTREGA, " &
                                " NR_DOCUMENTO, " &
                                " NR_CUPOM_FISCAL, " &
                                " NR_QUANTIDADE, " &
                                " NR_QUANTIDADE_PESO, " &
                                " NR_PLACA, " &
                                " VL_UNITARIO, " &
                                " VL_TOTAL_PRODUTOS, " &
                                " VL_ACRESCIMO_RATEADO, " &
                                " VL_ACRESCIMO_ITEM, " &
                                " VL_ULTIMA_COMPRA, " &
                                " VL_CUSTO_MEDIO, " &
                                " VL_CUSTO_REPOSICAO, " &
                                " VL_COMISSAO, " &
                                " PR_COMISSAO, " &
                                " VL_BASE_ICMS, " &
                                " AL_ICMS, " &
                                " VL_ICMS, " &
                                " VL_ICMS_SUBSTITUICAO, " &
                                " VL_PIS, " &
                                " VL_COFINS, " &
                                " VL_FRETE, " &
                                " VL_SEGURO, " &
                                " VL_OUTRAS, " &
                                " VL_DESCONTO, " &
                                " VL_DESCONTO_ITEM, " &
                                " CD_REDUCAO_Z, " &
                                " DT_MOVIMENTO_REDUCAO_Z, " &
                                " DT_REDUCAO_Z, " &
                                " HR_REDUCAO_Z, " &
                                " VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                                " CD_IMPRESSORA, " &
                                " AL_ISS, " &
                                " VL_BASE_ISS, " &
                                " VL_ISS, " &
                                " DS_ENTIDADE_PDV, " &
                                " NR_CPFCNPJ_ENTIDADE_PDV, " &
                                " CD_NOME_PROMOCAO, " &
                                " DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                " DS_ORIGEM, " &
                                " CD_CLASSIFICACAO" &
                                ") " &
                                "SELECT " &
                                    Codigo_Usuario & " , " &
                                    "CD_ID, " &
                                    "CD_CONVENIO_LANCAMENTO, " &
                                    "CD_STATUS, " &
                                    "DS_STATUS, " &
                                    "CD_FORNECEDOR_PRINCIPAL, " &
                                    "CD_LANCAMENTO, " &
                                    "CD_ITEM, " &
                                    "CD_EMPRESA, CD_FILIAL, " &
                                    "CD_MATERIAL, " &
                                    "DS_SUBGRUPO, " &
                                    "DS_GRUPO, " &
                                    "CD_CME, " &
                                    "CD_CLIENTE, CD_VENDEDOR, " &
                                    "CD_TRANSPORTADOR, " &
                                    "CD_CARTEIRA, " &
                                    "CD_FORMA_PAGAMENTO, " &
                                    "DS_MATERIAL, " &
                                    "DS_UNIDADE, " &
                                    "DS_CFOP, " &
                                    "DS_NATUREZA, " &
                                    "DT_EMISSAO, DT_CUPOM_FISCAL, " &
                                    "NR_CUPOM_FISCAL, " &
                                    "NR_CUPOM_FISCAL, " &
                                    "NR_QUANTIDADE, " &
                                    "NR_QUANTIDADE * NR_INDICE, " &
                                    "'', " &
                                    "VL_UNITARIO, " &
                                    "VL_TOTAL, " &
                                    "VL_ACRESCIMO_RATEADO, " &
                                    "VL_ACRESCIMO_ITEM, " &
                                    "VL_ULTIMA_COMPRA, " &
                                    "VL_CUSTO_MEDIO, " &
                                    "VL_CUSTO_REPOSICAO, " &
                                    "VL_COMISSAO, " &
                                    "PR_COMISSAO, " &
                                    "VL_BASE_ICMS, " &
                                    "AL_ICMS, " &
                                    "VL_ICMS, " &
                                    "VL_ICMS_SUBST, " &
                                    "VL_PIS, " &
                                    "VL_COFINS, " &
                                    "0, " &
                                    "0, " &
                                    "0, " &
                                    "VL_DESCONTO, " &
                                    "VL_DESCONTO_ITEM, " &
                                    "CD_REDUCAO_Z, " &
                                    "DT_MOVIMENTO_REDUCAO_Z, " &
                                    "DT_REDUCAO_Z, " &
                                    "HR_REDUCAO_Z, " &
                                    "VL_VENDA_LIQUIDA_REDUCAO_Z, " &
                                    "CD_IMPRESSORA, " &
                                    "AL_ISS, " &
                                    "VL_BASE_ISS, " &
                                    "VL_ISS, " &
                                    "DS_ENTIDADE_PDV, " &
                                    "NR_CPFCNPJ_ENTIDADE_PDV, " &
                                    "CD_NOME_PROMOCAO, " &
                                    "DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                                    "'PDV', " &
                                    "CD_CLASSIFICACAO " &
                                "FROM DBO.SRE_REL_FATURAMENTO_PDV_SERVICOS " &
                                "WHERE (" & Sql_Inventario & ")")

            ' Filter for returns recorded as other invoices. It uses the same date range,
            ' restricted to CD_TIPO_DEVOLUCAO = 7, and the company/branch rule works as in
            ' Sql_Inventario, with the branch applied only when a company is typed.
            Filtro_Nota_Entrada = " (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                  " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                  " AND (CD_TIPO_DEVOLUCAO = 7) "

            If Trim(txt_Empresa.Text).Length > 0 Then

                Filtro_Nota_Entrada = Filtro_Nota_Entrada & " AND CD_EMPRESA = " & CLng(txt_Empresa.Text)

                If Trim(txt_Filial.Text).Length > 0 Then
                    Filtro_Nota_Entrada = Filtro_Nota_Entrada & " AND CD_FILIAL = " & CLng(txt_Filial.Text)
                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - Outras NF."
            Application.DoEvents()

            ' Inserts returns from SRE_REL_OUTRAS_NOTAS_DEVOLUCOES with X_DEVOLUCAO = 1 and origin
            ' 'DVO'. DT_SAIDA fills both DT_ENTREGA and DT_SAIDA, NR_DOCUMENTO fills both document
            ' columns, and VL_DESCONTO takes the source's VL_DESCONTO_RATEADO.
            CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO, " &
                                " CD_ID_ITEM, " &
                                " X_DEVOLUCAO, " &
                                " CD_STATUS, " &
                                " DS_STATUS, " &
                                " CD_FORNECEDOR_PRINCIPAL, " &
                                " DS_SITTRIBUTARIA, " &
                                " CD_LANCAMENTO, " &
                                " CD_ITEM, " &
                                " CD_EMPRESA, CD_FILIAL, " &
                                " CD_VEICULO, " &
                                " CD_MATERIAL, " &
                                " DS_SUBGRUPO, " &
                                " DS_GRUPO, " &
                                " CD_CME, " &
                                " CD_FORNECEDOR_MATERIAL, " &
                                " CD_CLIENTE, CD_VENDEDOR, " &
                                " CD_TRANSPORTADOR, " &
                                " CD_CARTEIRA, " &
                                " CD_FORMA_PAGAMENTO, " &
                                " DS_MATERIAL, " &
                                " DS_UNIDADE, " &
                                " DS_CFOP, " &
                                " DS_NATUREZA_OPERACAO, " &
                                " DT_EMISSAO, DT_ENTREGA, DT_SAIDA, " &
                                " NR_DOCUMENTO, " &
                                " NR_CUPOM_FISCAL, " &
                                " NR_QUANTIDADE, " &
                                " NR_QUANTIDADE_PESO, " &
                                " NR_PLACA, " &
                                " VL_UNITARIO, " &
                                " VL_TOTAL_PRODUTOS, " &
                                " VL_COMISSAO, " &
                                " PR_COMISSAO, " &
                                " VL_BASE_ICMS, " &
                                " VL_ICMS, " &
                                " VL_ICMS_SUBSTITUICAO, " &
                                " VL_PIS, " &
                                " VL_COFINS, " &
                                " VL_FRETE, " &
                                " VL_SEGURO, " &
                                " VL_OUTRAS, " &
                                " AL_ICMS, " &
                                " AL_IPI, " &
                                " VL_IPI, " &
                                " NR_ORDEM_COMPRA, " &
                                " NR_ORDEM_CARREGAMENTO, " &
                                " DS_OBS, " &
                                " DS_MOTIVO_CANCELAMENTO, " &
                                " PR_LUCRO_CALCULADO, " &
                                " VL_MARGEM_CALCULADA, " &
                                " PR_MARGEM_CALCULADA, " &
                                " VL_FRETE_FOB, " &
                                " VL_DESCONTO_ITEM, " &
                                " NR_PESO_BRUTO, " &
                                " NR_PESO_LIQUIDO, " &
                                " VL_DESCONTO, " &
                                " DS_ORIGEM, " &
                                " CD_CLASSIFICACAO" &
                                ") " &
                                "SELECT " &
                                    Codigo_Usuario & " , " &
                                    "CD_ID, " &
                                    "1, " &
                                    "CD_STATUS, " &
                                    "DS_STATUS, " &
                                    "CD_FORNECEDOR_PRINCIPAL, " &
                                    "DS_SITTRIBUTARIA, " &
                                    "CD_LANCAMENTO, " &
                                    "CD_ITEM, " &
                                    "CD_EMPRESA, CD_FILIAL, " &
                                    "CD_VEICULO, " &
                                    "CD_MATERIAL, " &
                                    "DS_SUBGRUPO, " &
                                    "DS_GRUPO, " &
                                    "CD_CME, " &
                                    "CD_FORNECEDOR_MATERIAL, " &
                                    "CD_CLIENTE, CD_VENDEDOR, " &
                                    "CD_TRANSPORTADOR, " &
                                    "CD_CARTEIRA, " &
                                    "CD_FORMA_PAGAMENTO, " &
                                    "DS_MATERIAL, " &
                                    "DS_UNIDADE, " &
                                    "DS_CFOP, " &
                                    "DS_NATUREZA, " &
                                    "DT_EMISSAO, DT_SAIDA,  DT_SAIDA, " &
                                    "NR_DOCUMENTO, " &
                                    "NR_DOCUMENTO, " &
                                    "NR_QUANTIDADE, " &
                                    "NR_QUANTIDADE * NR_INDICE, " &
                                    "NR_PLACA, " &
                                    "VL_UNITARIO, " &
                                    "VL_TOTAL_PRODUTOS, " &
                                    "VL_COMISSAO, " &
                                    "PR_COMISSAO, " &
                                    "VL_BASE_ICMS, " &
                                    "VL_ICMS, " &
                                    "VL_ICMS_SUBST, " &
                                    "VL_PIS, " &
                                    "VL_COFINS, " &
                                    "VL_FRETE, " &
                                    "VL_SEGURO, " &
                                    "VL_OUTRAS, " &
                                    "AL_ICMS, " &
                                    "AL_IPI, " &
                                    "VL_IPI, " &
                                    "NR_ORDEM_COMPRA, " &
                                    "NR_ORDEM_CARREGAMENTO, " &
                                    "DS_OBS, " &
                                    "DS_MOTIVO_CANCELAMENTO, " &
                                    "PR_LUCRO_CALCULADO, " &
                                    "VL_MARGEM_CALCULADA, " &
                                    "PR_MARGEM_CALCULADA, " &
                                    "VL_FRETE_FOB, " &
                                    "VL_DESCONTO_ITEM, " &
                                    "NR_PESO_BRUTO, " &
                                    "NR_PESO_LIQUIDO, " &
                                    "VL_DESCONTO_RATEADO, " &
                                    "'DVO', " &
                                    "CD_CLASSIFICACAO " &
                                "FROM DBO.SRE_REL_OUTRAS_NOTAS_DEVOLUCOES " & _
                                "WHERE " & _
                                    Filtro_Nota_Entrada)

            ' A client-side cursor loads the whole result locally, which lets RecordCount below
            ' return the real row count.
            rst_Inventario = New ADODB.Recordset
            rst_Inventario.ActiveConnection = CnBanco
            rst_Inventario.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Selects billing launches that an entry note references as returned. The entry note
            ' must have status 2, a non-null CD_NOTA_FATURAMENTO_DEVOLUCAO and DT_ENTRADA in the
            ' range. No company or branch filter is applied to this path.
            Filtro_Nota_Entrada = "CD_LANCAMENTO IN(SELECT " & _
                                  "CD_NOTA_FATURAMENTO_DEVOLUCAO " & _
                                  "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " & _
                                  "WHERE (CD_STATUS = 2) " & _
                                  "AND (CD_NOTA_FATURAMENTO_DEVOLUCAO IS NOT NULL) " & _
                                  "AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                                    "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

            ' State 1 is the ADO open state. The recordset was just created, so this check only
            ' matters if the code above is changed to reuse an open one.
            If rst_Inventario.State = 1 Then
                rst_Inventario.Close()
            End If

            ' ISNULL turns missing keys and sellers into 0, so the values concatenated into the
            ' per-item SQL below are always numeric text and never empty.
            sSql = "SELECT ISNULL(CD_ITEM, 0) AS CD_ITEM, " & _
                          "ISNULL(CD_LANCAMENTO, 0) AS CD_LANCAMENTO, " & _
                          "ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " & _
                          "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                          "WHERE " & Filtro_Nota_Entrada

            rst_Inventario.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            sSql = String.Empty

            ' One INSERT is issued per returned invoice item, so the number of round trips to the
            ' server grows with the item count. When the count is zero, nothing is inserted for
            ' this return type.
            If rst_Inventario.RecordCount > 0 Then

                Do While Not rst_Inventario.EOF

                    ' Narrows the return rows to one original launch and item pair, again limited
                    ' to entry dates in the period. For example, launch 500 item 2 matches only
                    ' the returns that point back to that exact line.
                    Filtro_Nota_Entrada = "(CD_NOTA_FATURAMENTO_DEVOLUCAO = " & rst_Inventario("CD_LANCAMENTO").Value & ") " & _
                                          "AND (CD_ITEM_DEVOLUCAO = " & rst_Inventario("CD_ITEM").Value & ") " &
                                          "AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                                            "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - NF Compras."
                    Application.DoEvents()

                    ' Inserts purchase-side returns with origin 'DVC'. CD_VENDEDOR is not read
                    ' from the return source. It is the seller of the original billing item,
                    ' written into the SELECT as a literal. VL_DESCONTO takes VL_DESCONTO_RATEADO,
                    ' and NR_DOCUMENTO fills both document columns.
                    CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO, " &
                                        " CD_ID_ITEM, " &
                                        " X_DEVOLUCAO, " &
                                        " CD_STATUS, " &
                                        " DS_STATUS, " &
                                        " CD_FORNECEDOR_PRINCIPAL, " &
                                        " DS_SITTRIBUTARIA, " &
                                        " CD_LANCAMENTO, " &
                                        " CD_ITEM, " &
                                        " CD_EMPRESA, CD_FILIAL, " &
                                        " CD_MATERIAL, " &
                                        " DS_SUBGRUPO, " &
                                        " DS_GRUPO, " &
                                        " CD_CME, " &
                                        " CD_FORNECEDOR_MATERIAL, " &
                                        " CD_CLIENTE, " &
                                        " CD_VENDEDOR, " &
                                        " CD_TRANSPORTADOR, " &
                                        " CD_CARTEIRA, " &
                                        " CD_FORMA_PAGAMENTO, " &
                                        " DS_MATERIAL, " &
                                        " DS_UNIDADE, " &
                                        " DS_CFOP, " &
                                        " DS_NATUREZA_OPERACAO, " &
                                        " DT_EMISSAO, " &
                                        " NR_DOCUMENTO, " &
                                        " NR_CUPOM_FISCAL, " &
                                        " NR_QUANTIDADE, " &
                                        " NR_QUANTIDADE_PESO, " &
                                        " NR_PLACA, " &
                                        " VL_UNITARIO, " &
                                        " VL_TOTAL_PRODUTOS, " &
                                        " VL_BASE_ICMS, " &
                                        " VL_ICMS, " &
                                        " VL_ICMS_SUBSTITUICAO, " &
                                        " VL_PIS, " &
                                        " VL_COFINS, " &
                                        " VL_FRETE, " &
                                        " VL_SEGURO, " &
                                        " VL_OUTRAS, " &
                                        " AL_ICMS, " &
                                        " AL_IPI, " &
                                        " VL_IPI, " &
                                        " DS_OBS, " &
                                        " VL_DESCONTO_ITEM, " &
                                        " VL_DESCONTO, " &
                                        " DS_ORIGEM, " &
                                        " CD_CLASSIFICACAO" &
                                        ") " &
                                        "SELECT " &
                                            Codigo_Usuario & " , " &
                                            "CD_ID, " &
                                            "1, " &
                                            "CD_STATUS, " &
                                            "DS_STATUS, " &
                                            "CD_FORNECEDOR_PRINCIPAL, " &
                                            "DS_SITTRIBUTARIA, " &
                                            "CD_LANCAMENTO, " &
                                            "CD_ITEM, " &
                                            "CD_EMPRESA, CD_FILIAL, " &
                                            "CD_MATERIAL, " &
                                            "DS_SUBGRUPO, " &
                                            "DS_GRUPO, " &
                                            "CD_CME, " &
                                            "CD_FORNECEDOR_MATERIAL, " &
                                            "CD_CLIENTE, " &
                                            rst_Inventario("CD_VENDEDOR").Value & ", " &
                                            "CD_TRANSPORTADOR, " &
                                            "CD_CARTEIRA, " &
                                            "CD_FORMA_PAGAMENTO, " &
                                            "DS_MATERIAL, " &
                                            "DS_UNIDADE, " &
                                            "DS_CFOP, " &
                                            "DS_NATUREZA, " &
                                            "DT_EMISSAO, " &
                                            "NR_DOCUMENTO, " &
                                            "NR_DOCUMENTO, " &
                                            "NR_QUANTIDADE, " &
                                            "NR_QUANTIDADE * NR_INDICE, " &
                                            "NR_PLACA, " &
                                            "VL_UNITARIO, " &
                                            "VL_TOTAL, " &
                                            "VL_BASE_ICMS, " &
                                            "VL_ICMS, " &
                                            "VL_ICMS_SUBST, " &
                                            "VL_PIS, " &
                                            "VL_COFINS, " &
                                            "VL_FRETE, " &
                                            "VL_SEGURO, " &
                                            "VL_OUTRAS, " &
                                            "AL_ICMS, " &
                                            "AL_IPI, " &
                                            "VL_IPI, " &
                                            "DS_OBS, " &
                                            "VL_DESCONTO_ITEM, " &
                                            "VL_DESCONTO_RATEADO, " &
                                            "'DVC', " &
                                            "CD_CLASSIFICACAO " &
                                        "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES " & _
                                        "WHERE " & _
                                            Filtro_Nota_Entrada)

                    ' Advancing here is what ends the Do While. Without it, EOF would never become
                    ' true and the same INSERT would repeat.
                    rst_Inventario.MoveNext()

                Loop

            End If

            ' Closed and released before a new Recordset is assigned to the same variable for the
            ' second return path.
            rst_Inventario.Close()
            rst_Inventario = Nothing

            rst_Inventario = New ADODB.Recordset

            ' Second return path, for issued invoices. The filter uses CD_TIPO_DEVOLUCAO = 7 and
            ' the date range, and a CD_NOTA must be referenced by a valid entry note in the period
            ' through CD_NOTA_EMITIDA_DEVOLUCAO. Company and branch come from Codigo_Empresa and
            ' Codigo_Filial, not from the form's text boxes, and both are always applied.
            Filtro_Nota_Entrada = "(DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                  " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) " & _
                                  " AND (CD_TIPO_DEVOLUCAO = 7)" & _
                                  " AND (CD_EMPRESA = " & Codigo_Empresa & ")" & _
                                  " AND (CD_FILIAL = " & Codigo_Filial & ")" & _
                                  " AND CD_NOTA IN (SELECT " & _
                                                        "CD_NOTA_EMITIDA_DEVOLUCAO " & _
                                                        "FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " & _
                                                        "WHERE (CD_STATUS = 2) " & _
                                                        "AND (CD_NOTA_EMITIDA_DEVOLUCAO IS NOT NULL) " & _
                                                        "AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                                                          "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)))"

            rst_Inventario.ActiveConnection = CnBanco
            rst_Inventario.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If rst_Inventario.State = 1 Then
                rst_Inventario.Close()
            End If

            ' CD_NOTA is aliased as CD_LANCAMENTO, so the loop below reads the same field names as
            ' the first return loop.
            sSql = "SELECT ISNULL(CD_ITEM, 0) AS CD_ITEM, " & _
                          "ISNULL(CD_NOTA, 0) AS CD_LANCAMENTO, " & _
                          "ISNULL(CD_VENDEDOR, 0) AS CD_VENDEDOR " & _
                          "FROM DBO.SEL_NOTAS_EMITIDAS_ITENS " & _
                          "WHERE " & Filtro_Nota_Entrada

            rst_Inventario.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            sSql = String.Empty

            If rst_Inventario.RecordCount > 0 Then

                Do While Not rst_Inventario.EOF

                    ' Matches returns by the issued note number and item instead of the billing
                    ' launch, within the same entry date range.
                    Filtro_Nota_Entrada = "(CD_NOTA_EMITIDA_DEVOLUCAO = " & rst_Inventario("CD_LANCAMENTO").Value & ") " & _
                                          "AND (CD_ITEM_DEVOLUCAO = " & rst_Inventario("CD_ITEM").Value & ") " &
                                          "AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & _
                                                            "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    ' The status text repeats the earlier one, so the user sees no change between
                    ' the two return paths.
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Devoluções - NF Compras."
                    Application.DoEvents()

                    ' Same insert as the 'DVC' path, except that NR_CUPOM_FISCAL takes
                    ' CD_NOTA_EMITIDA_DEVOLUCAO and the origin tag is 'DON'. Rows from both paths
                    ' come from SRE_REL_COMPRAS_DEVOLUCOES and differ only in these two columns
                    ' and in the filter.
                    CnBanco.Execute("INSERT INTO DBO.TMP_FATURAMENTO_DEVOLUCOES(CD_USUARIO, " &
                                        " CD_ID_ITEM, " &
                                        " X_DEVOLUCAO, " &
                                        " CD_STATUS, " &
                                        " DS_STATUS, " &
                                        " CD_FORNECEDOR_PRINCIPAL, " &
                                        " DS_SITTRIBUTARIA, " &
                                        " CD_LANCAMENTO, " &
                                        " CD_ITEM, " &
                                        " CD_EMPRESA, CD_FILIAL, " &
                                        " CD_MATERIAL, " &
                                        " DS_SUBGRUPO, " &
                                        " DS_GRUPO, " &
                                        " CD_CME, " &
                                        " CD_FORNECEDOR_MATERIAL, " &
                                        " CD_CLIENTE, " &
                                        " CD_VENDEDOR, " &
                                        " CD_TRANSPORTADOR, " &
                                        " CD_CARTEIRA, " &
                                        " CD_FORMA_PAGAMENTO, " &
                                        " DS_MATERIAL, " &
                                        " DS_UNIDADE, " &
                                        " DS_CFOP, " &
                                        " DS_NATUREZA_OPERACAO, " &
                                        " DT_EMISSAO, " &
                                        " NR_DOCUMENTO, " &
                                        " NR_CUPOM_FISCAL, " &
                                        " NR_QUANTIDADE, " &
                                        " NR_QUANTIDADE_PESO, " &
                                        " NR_PLACA, " &
                                        " VL_UNITARIO, " &
                                        " VL_TOTAL_PRODUTOS, " &
                                        " VL_BASE_ICMS, " &
                                        " VL_ICMS, " &
                                        " VL_ICMS_SUBSTITUICAO, " &
                                        " VL_PIS, " &
                                        " VL_COFINS, " &
                                        " VL_FRETE, " &
                                        " VL_SEGURO, " &
                                        " VL_OUTRAS, " &
                                        " AL_ICMS, " &
                                        " AL_IPI, " &
                                        " VL_IPI, " &
                                        " DS_OBS, " &
                                        " VL_DESCONTO_ITEM, " &
                                        " VL_DESCONTO, " &
                                        " DS_ORIGEM, " &
                                        " CD_CLASSIFICACAO" &
                                        ") " &
                                        "SELECT " &
                                            Codigo_Usuario & " , " &
                                            "CD_ID, " &
                                            "1, " &
                                            "CD_STATUS, " &
                                            "DS_STATUS, " &
                                            "CD_FORNECEDOR_PRINCIPAL, " &
                                            "DS_SITTRIBUTARIA, " &
                                            "CD_LANCAMENTO, " &
                                            "CD_ITEM, " &
                                            "CD_EMPRESA, CD_FILIAL, " &
                                            "CD_MATERIAL, " &
                                            "DS_SUBGRUPO, " &
                                            "DS_GRUPO, " &
                                            "CD_CME, " &
                                            "CD_FORNECEDOR_MATERIAL, " &
                                            "CD_CLIENTE, " &
                                            rst_Inventario("CD_VENDEDOR").Value & ", " &
                                            "CD_TRANSPORTADOR, " &
                                            "CD_CARTEIRA, " &
                                            "CD_FORMA_PAGAMENTO, " &
                                            "DS_MATERIAL, " &
                                            "DS_UNIDADE, " &
                                            "DS_CFOP, " &
                                            "DS_NATUREZA, " &
                                            "DT_EMISSAO, " &
                                            "NR_DOCUMENTO, " &
                                            "CD_NOTA_EMITIDA_DEVOLUCAO, " &
                                            "NR_QUANTIDADE, " &
                                            "NR_QUANTIDADE * NR_INDICE, " &
                                            "NR_PLACA, " &
                                            "VL_UNITARIO, " &
                                            "VL_TOTAL, " &
                                            "VL_BASE_ICMS, " &
                                            "VL_ICMS, " &
                                            "VL_ICMS_SUBST, " &
                                            "VL_PIS, " &
                                            "VL_COFINS, " &
                                            "VL_FRETE, " &
                                            "VL_SEGURO, " &
                                            "VL_OUTRAS, " &
                                            "AL_ICMS, " &
                                            "AL_IPI, " &
                                            "VL_IPI, " &
                                            "DS_OBS, " &
                                            "VL_DESCONTO_ITEM, " &
                                            "VL_DESCONTO_RATEADO, " &
                                            "'DON', " &
                                            "CD_CLASSIFICACAO " &
                                        "FROM DBO.SRE_REL_COMPRAS_DEVOLUCOES " & _
                                        "WHERE " & _
                                            Filtro_Nota_Entrada)

                    rst_Inventario.MoveNext()

                Loop

            End If

            rst_Inventario.Close()
            rst_Inventario = Nothing

            ' The server date/time text becomes part of the file name. Slashes are replaced
            ' because they would be read as path separators.
            Var_File = Funcoes.Busca_DataHora_Servidor(1)

            Var_File = Replace(Var_File, "/", "_")

            ' Combines Ds_Caminho_Padrao, Dt_Inicial and Dt_Final as they stand, so the default
            ' path must already end with a separator for the file to land inside that folder.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Cupom_ Fiscal_Conferencia__" & Dt_Inicial & "--" & Dt_Final & "___" & Var_File & ".txt"

            ' An existing file with the same name is removed before a new file is created in its
            ' place.
            If File.Exists(Ds_Nome_Arquivo) Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            NewFile = File.CreateText(Ds_Nome_Arquivo)

            ' Three recordsets share CnBanco and use client cursors, so RecordCount is reliable
            ' before any loop begins.
            rst_Itens = New ADODB.Recordset
            rst_Itens.ActiveConnection = CnBanco
            rst_Itens.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            rst_Itens_Detalhes = New ADODB.Recordset
            rst_Itens_Detalhes.ActiveConnection = CnBanco
            rst_Itens_Detalhes.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            rst_Empresa = New ADODB.Recordset
            rst_Empresa.ActiveConnection = CnBanco
            rst_Empresa.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Here and in the detail query only this user's rows are read, as the DELETE above
            ' clears only those.
            sSql = " SELECT CD_MATERIAL, MAX(DS_MATERIAL) DESC_MATERIAL " & _
                   "FROM SRE_TMP_FATURAMENTO " & _
                   "WHERE CD_USUARIO = " & Codigo_Usuario & " " & _
                   "GROUP BY CD_MATERIAL " & _
                   "ORDER BY CD_MATERIAL "

            ' Lists each distinct material in the user's sales rows, in code order.
            ' MAX(DS_MATERIAL) picks one description when a code appears with different texts.
            rst_Itens.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If rst_Itens.RecordCount > 0 Then

                ' The progress bar's Maximum equals the number of materials in the sales section.
                Progress_Bar.Maximum = rst_Itens.RecordCount

                ' Column legend lines, tagged 0, placed at the top of the file. Each legend names
                ' the fields of record types 1 (material), 2 (document), 3 (material subtotal) and
                ' 4. The grand total line itself is written later with tag 9.
                Tx_String = "|0|1|CODIGO_MATERIAL|DESCRICAO_MATERIAL|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|2|CODIGO_DO_LANCAMENTO|DATA_EMISSAO|NUMERO_DOCUMENTO|COD_CLIENTE|DESC_CLIENTE|DESC_CFOP|VALOR_DOCUMENTO|BASE_ICMS|ALIQ_ICMS|VALOR_ICMS|VALOR_PIS|VALOR_COFINS|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|3|VALOR_DOCUMETOS_MATERIAL|VALOR_BASE_ICMS_MATERIAL|VALOR_ALIQ_ICMS_MATERIAL|VALOR_ICMS_MATERIAL|VALOR_PIS_MATERIAL|VALOR_COFINS_MATERIAL|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|4|VALOR_DOCUMENTOS_TOTAL|VALOR_BASE_ICMS_TOTAL|VALOR_ALIQ_ICMS_TOTAL|VALOR_ICMS_TOTAL|VALOR_PIS_TOTAL|VALOR_COFINS_TOTAL|"

                NewFile.WriteLine(Tx_String)

            Else

                ' With no sales rows, the empty file is closed and deleted and the method exits.
                ' Any return rows already inserted are not reported, because the returns section
                ' is reached only after the sales section.
                rst_Itens.Close()

                NewFile.Close()
                File.Delete(Ds_Nome_Arquivo)

                Loading_Fim()

                MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")

                Exit Sub

            End If

            ' Client cursor rows can be revisited, so MoveFirst sets the position explicitly
            ' before the material loop.
            rst_Itens.MoveFirst()

            Do While Not rst_Itens.EOF

                ' The material subtotals start at zero for each material, so figures from one
                ' material never carry into the next.
                total_cupons = 0
                total_Aliq_ICMS = 0
                total_Base_ICMS = 0
                total_COFINS = 0
                total_PIS = 0
                total_ICMS_Acres_Subst = 0

                Tx_String = "|1|" & rst_Itens.Fields("CD_MATERIAL").Value & "|" & _
                                    rst_Itens.Fields("DESC_MATERIAL").Value

                NewFile.WriteLine(Tx_String)

                ' One line per document for the current material. Rows are grouped by origin,
                ' material and document number, so the same number from two origins gives two
                ' lines. VALOR_DOC adds freight, insurance, IPI, other charges and both
                ' surcharges, subtracts the discount and the retention discount, then adds the
                ' products and subtracts the item discount. The non-PDV branch also adds ICMS
                ' substitution. For example, products 100, item discount 5, prorated surcharge 2
                ' and discount 3 give 94. All rows inserted above carry 'PDV'.
                sSql = "	SELECT " & _
                       " MAX(CD_LANCAMENTO) AS COD_LANCAMENTO, " & _
                       " MAX(DT_EMISSAO) AS DATA_EMISSAO, " & _
                       " NR_DOCUMENTO, " & _
                       " MAX(CD_CLIENTE) AS COD_CLI, " & _
                       " MAX(DS_CLIENTE) AS DESC_CLI, " & _
                       " MAX(DS_CFOP) DESC_CFOP, " & _
                       " CASE " & _
                       " WHEN DS_ORIGEM = 'PDV' THEN " & _
                       " ( ( SUM(VL_FRETE) + " & _
                       "   SUM(VL_SEGURO) + " & _
                       "   SUM(VL_IPI) + " & _
                       "   SUM(VL_OUTRAS) + " & _
                       "   SUM(VL_ACRESCIMO_ITEM) + " & _
                       "   SUM(VL_ACRESCIMO_RATEADO) - " & _
                       "   SUM(VL_DESCONTO) - " & _
                       "   SUM(VL_DESCONTO_RETENCOES) ) " & _
                       " + SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) ) " & _
                       " ELSE " & _
                       " (( SUM(VL_ICMS_SUBSTITUICAO) + " & _
                       " SUM(VL_FRETE) + " & _
                       " sUM(VL_SEGURO) + " & _
                       " SUM(VL_IPI) +  " & _
                       " SUM(VL_OUTRAS) + " & _
                       " SUM(VL_ACRESCIMO_ITEM) + " & _
                       "  SUM(VL_ACRESCIMO_RATEADO) - " & _
                       "  SUM(VL_DESCONTO) - " & _
                       " SUM(VL_DESCONTO_RETENCOES))  + SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) ) END as VALOR_DOC, " & _
                       " SUM(VL_BASE_ICMS) BASE_ICMS, " & _
                       " MAX(AL_ICMS) ALIQ_ICMS,  " & _
                       " SUM(VL_ICMS) VALOR_ICMS, " & _
                       " SUM(VL_PIS) VALOR_PIS, " & _
                       " SUM(VL_COFINS) VALOR_COFINS " & _
                       "FROM SRE_TMP_FATURAMENTO " & _
                       " WHERE CD_MATERIAL = " & rst_Itens.Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario & " " & _
                       " GROUP BY DS_ORIGEM, CD_MATERIAL, NR_DOCUMENTO" & _
                       " ORDER BY NR_DOCUMENTO "

                ' The same recordset object is reopened once per material, which is why it is
                ' closed at the end of each pass.
                rst_Itens_Detalhes.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                rst_Itens_Detalhes.MoveFirst()

                Do While Not rst_Itens_Detalhes.EOF

                    ' Builds the type 2 line in the legend's field order, ending with a pipe.
                    ' Values are turned into text with the current culture, so decimal separators
                    ' and date formats follow the machine's regional settings.
                    Tx_String = "|2|"

                    Tx_String = Tx_String & rst_Itens_Detalhes("COD_LANCAMENTO").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("DATA_EMISSAO").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("NR_DOCUMENTO").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("COD_CLI").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("DESC_CLI").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("DESC_CFOP").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_DOC").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("BASE_ICMS").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("ALIQ_ICMS").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_ICMS").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_PIS").Value
                    Tx_String = Tx_String & "|"
                    Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_COFINS").Value
                    Tx_String = Tx_String & "|"

                    NewFile.WriteLine(Tx_String)

                    ' The values are added up as they are read. The aliquot is overwritten instead
                    ' of summed, so a subtotal carries the MAX(AL_ICMS) of the last document in
                    ' NR_DOCUMENTO order. For example, documents at 12 and then 18 leave 18.
                    total_cupons = total_cupons + rst_Itens_Detalhes("VALOR_DOC").Value
                    total_Base_ICMS = total_Base_ICMS + rst_Itens_Detalhes("BASE_ICMS").Value
                    total_Aliq_ICMS = rst_Itens_Detalhes("ALIQ_ICMS").Value
                    total_ICMS_Acres_Subst = total_ICMS_Acres_Subst + rst_Itens_Detalhes("VALOR_ICMS").Value
                    total_PIS = total_PIS + rst_Itens_Detalhes("VALOR_PIS").Value
                    total_COFINS = total_COFINS + rst_Itens_Detalhes("VALOR_COFINS").Value

                    rst_Itens_Detalhes.MoveNext()
                Loop

                ' Type 3 line with this material's subtotals, written right after its document
                ' lines.
                Tx_String = "|3|" & CStr(total_cupons) & "|" & _
                                    CStr(total_Base_ICMS) & "|" & _
                                    CStr(total_Aliq_ICMS) & "|" & _
                                    CStr(total_ICMS_Acres_Subst) & "|" & _
                                    CStr(total_PIS) & "|" & _
                                    CStr(total_COFINS) & "|"
                NewFile.WriteLine(Tx_String)

                ' Rolls the material subtotals into the grand totals. The aliquot again takes the
                ' latest value, so the grand total shows the aliquot of the last material
                ' processed.
                total_cupons_total = total_cupons_total + total_cupons
                total_Base_ICMS_total = total_Base_ICMS_total + total_Base_ICMS
                total_Aliq_ICMS_total = total_Aliq_ICMS
                total_ICMS_Acres_Subst_total = total_ICMS_Acres_Subst_total + total_ICMS_Acres_Subst
                total_PIS_Total = total_PIS_Total + total_PIS
                total_COFINS_total = total_COFINS_total + total_COFINS

                ' Must close before the next material's Open, because ADO does not allow Open on a
                ' recordset that is already open.
                rst_Itens_Detalhes.Close()

                rst_Itens.MoveNext()
            Loop

            ' The grand total line is tagged 9 and closes the sales section.
            Tx_String = "|9|" & CStr(total_cupons_total) & "|" & _
                                CStr(total_Base_ICMS_total) & "|" & _
                                CStr(total_Aliq_ICMS_total) & "|" & _
                                CStr(total_ICMS_Acres_Subst_total) & "|" & _
                                CStr(total_PIS_Total) & "|" & _
                                CStr(total_COFINS_total) & "|"

            NewFile.WriteLine(Tx_String)

            rst_Itens.Close()

            rst_Inventario_Itens = New ADODB.Recordset
            rst_Inventario_Itens.ActiveConnection = CnBanco
            rst_Inventario_Itens.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' New objects are created for the returns section, so no state is left over from the
            ' sales loops.
            rst_Itens_Detalhes = New ADODB.Recordset
            rst_Itens_Detalhes.ActiveConnection = CnBanco
            rst_Itens_Detalhes.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Saves the sales grand total before the totals are reused for returns. The type 20
            ' line needs it to compute the net value.
            W_VL_TOTAL_DOCUMENTOS_MATERIAL_DEVOLUCAO = total_cupons_total

            ' Same material listing as in the sales section, but read from the user's return rows.
            sSql = " SELECT CD_MATERIAL, MAX(DS_MATERIAL) DESC_MATERIAL " & _
                   "FROM SRE_TMP_FATURAMENTO_DEVOLUCOES " & _
                   "WHERE CD_USUARIO = " & Codigo_Usuario & " " & _
                   "GROUP BY CD_MATERIAL " & _
                   "ORDER BY CD_MATERIAL "

            rst_Inventario_Itens.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If rst_Inventario_Itens.RecordCount > 0 Then

                ' The returns legend uses tags 11 to 14, mirroring 1 to 4, and adds tag 20 for the
                ' final line. It is written only when at least one return material exists.
                Tx_String = "|0|--DEVOLUCOES--|"
                Tx_String = Tx_String & vbNewLine & "|0|11|CODIGO_MATERIAL|DESCRICAO_MATERIAL|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|12|CODIGO_DO_LANCAMENTO|DATA_EMISSAO|NUMERO_DOCUMENTO|COD_CLIENTE|DESC_CLIENTE|DESC_CFOP|VALOR_DOCUMENTO|BASE_ICMS|ALIQ_ICMS|VALOR_ICMS|VALOR_PIS|VALOR_COFINS|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|13|VALOR_DOCUMETOS_MATERIAL|VALOR_BASE_ICMS_MATERIAL|VALOR_ALIQ_ICMS_MATERIAL|VALOR_ICMS_MATERIAL|VALOR_PIS_MATERIAL|VALOR_COFINS_MATERIAL|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|14|VALOR_DOCUMENTOS_TOTAL|VALOR_BASE_ICMS_TOTAL|VALOR_ALIQ_ICMS_TOTAL|VALOR_ICMS_TOTAL|VALOR_PIS_TOTAL|VALOR_COFINS_TOTAL|"
                Tx_String = Tx_String & vbNewLine & _
                            "|0|20|VALOR_DOCUMENTOS_TOTAL|VALOR_DOCUMENTOS_DEVOLUCOES|VALOR FINAL: DOCUMENTOS - DOCUMENTOS_DEVOLUCAO|"

                NewFile.WriteLine(Tx_String)

                ' Resizes the progress bar for the returns section.
                Progress_Bar.Maximum = rst_Inventario_Itens.RecordCount

                rst_Inventario_Itens.MoveFirst()

                ' The grand totals are reset here. The sales figure is already saved in
                ' W_VL_TOTAL_DOCUMENTOS_MATERIAL_DEVOLUCAO.
                total_cupons_total = 0
                total_Base_ICMS_total = 0
                total_Aliq_ICMS_total = 0
                total_ICMS_Acres_Subst_total = 0
                total_PIS_Total = 0
                total_COFINS_total = 0

                Do While Not rst_Inventario_Itens.EOF

                    ' Zeroes the material subtotals for each return material.
                    total_cupons = 0
                    total_Aliq_ICMS = 0
                    total_Base_ICMS = 0
                    total_COFINS = 0
                    total_PIS = 0
                    total_ICMS_Acres_Subst = 0

                    Tx_String = "|11|" & rst_Inventario_Itens.Fields("CD_MATERIAL").Value & "|" & _
                                         rst_Inventario_Itens.Fields("DESC_MATERIAL").Value

                    NewFile.WriteLine(Tx_String)

                    ' Same grouping as the sales detail query, but without the
                    ' VL_DESCONTO_RETENCOES term. The rows come from the 'DVO', 'DVC' and 'DON'
                    ' inserts, none of which is 'PDV', so the ELSE branch applies and ICMS
                    ' substitution is included. For example, products 100 and ICMS substitution
                    ' 10, with everything else 0, give 110.
                    sSql = "	SELECT " & _
                           " MAX(CD_LANCAMENTO) AS COD_LANCAMENTO, " & _
                           " MAX(DT_EMISSAO) AS DATA_EMISSAO, " & _
                           " NR_DOCUMENTO, " & _
                           " MAX(CD_CLIENTE) AS COD_CLI, " & _
                           " MAX(DS_CLIENTE) AS DESC_CLI, " & _
                           " MAX(DS_CFOP) DESC_CFOP, " & _
                           " CASE " & _
                           " WHEN DS_ORIGEM = 'PDV' THEN " & _
                           " ( ( SUM(VL_FRETE) + " & _
                           "   SUM(VL_SEGURO) + " & _
                           "   SUM(VL_IPI) + " & _
                           "   SUM(VL_OUTRAS) + " & _
                           "   SUM(VL_ACRESCIMO_ITEM) + " & _
                           "   SUM(VL_ACRESCIMO_RATEADO) - " & _
                           "   SUM(VL_DESCONTO))  " & _
                           " + SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) ) " & _
                           " ELSE " & _
                           " (( SUM(VL_ICMS_SUBSTITUICAO) + " & _
                           " SUM(VL_FRETE) + " & _
                           " sUM(VL_SEGURO) + " & _
                           " SUM(VL_IPI) +  " & _
                           " SUM(VL_OUTRAS) + " & _
                           " SUM(VL_ACRESCIMO_ITEM) + " & _
                           "  SUM(VL_ACRESCIMO_RATEADO) - " & _
                           "  SUM(VL_DESCONTO))  " & _
                           " + SUM(VL_TOTAL_PRODUTOS) - SUM(VL_DESCONTO_ITEM) ) END as VALOR_DOC, " & _
                           " SUM(VL_BASE_ICMS) BASE_ICMS, " & _
                           " MAX(AL_ICMS) ALIQ_ICMS,  " & _
                           " SUM(VL_ICMS) VALOR_ICMS, " & _
                           " SUM(VL_PIS) VALOR_PIS, " & _
                           " SUM(VL_COFINS) VALOR_COFINS " & _
                           "FROM SRE_TMP_FATURAMENTO_DEVOLUCOES " & _
                           " WHERE CD_MATERIAL = " & rst_Inventario_Itens.Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario & " " & _
                           " GROUP BY DS_ORIGEM, CD_MATERIAL, NR_DOCUMENTO" & _
                           " ORDER BY NR_DOCUMENTO "

                    ' Opened once per return material and closed at the end of each pass, as in
                    ' the sales loop.
                    rst_Itens_Detalhes.Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                    rst_Itens_Detalhes.MoveFirst()

                    Do While Not rst_Itens_Detalhes.EOF

                        ' Type 12 line with the same field layout and culture-dependent formatting
                        ' as type 2.
                        Tx_String = "|12|"

                        Tx_String = Tx_String & rst_Itens_Detalhes("COD_LANCAMENTO").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("DATA_EMISSAO").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("NR_DOCUMENTO").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("COD_CLI").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("DESC_CLI").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("DESC_CFOP").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_DOC").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("BASE_ICMS").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("ALIQ_ICMS").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_ICMS").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_PIS").Value
                        Tx_String = Tx_String & "|"
                        Tx_String = Tx_String & rst_Itens_Detalhes("VALOR_COFINS").Value
                        Tx_String = Tx_String & "|"

                        NewFile.WriteLine(Tx_String)

                        ' The values are added and the aliquot is overwritten, following the same
                        ' rules as in the sales loop.
                        total_cupons = total_cupons + rst_Itens_Detalhes("VALOR_DOC").Value
                        total_Base_ICMS = total_Base_ICMS + rst_Itens_Detalhes("BASE_ICMS").Value
                        total_Aliq_ICMS = rst_Itens_Detalhes("ALIQ_ICMS").Value
                        total_ICMS_Acres_Subst = total_ICMS_Acres_Subst + rst_Itens_Detalhes("VALOR_ICMS").Value
                        total_PIS = total_PIS + rst_Itens_Detalhes("VALOR_PIS").Value
                        total_COFINS = total_COFINS + rst_Itens_Detalhes("VALOR_COFINS").Value

                        rst_Itens_Detalhes.MoveNext()
                    Loop

                    ' Type 13 line with this return material's subtotals.
                    Tx_String = "|13|" & CStr(total_cupons) & "|" & _
                                         CStr(total_Base_ICMS) & "|" & _
                                         CStr(total_Aliq_ICMS) & "|" & _
                                         CStr(total_ICMS_Acres_Subst) & "|" & _
                                         CStr(total_PIS) & "|" & _
                                         CStr(total_COFINS) & "|"
                    NewFile.WriteLine(Tx_String)

                    ' The grand totals now hold only return figures, because they were zeroed
                    ' before this loop.
                    total_cupons_total = total_cupons_total + total_cupons
                    total_Base_ICMS_total = total_Base_ICMS_total + total_Base_ICMS
                    total_Aliq_ICMS_total = total_Aliq_ICMS
                    total_ICMS_Acres_Subst_total = total_ICMS_Acres_Subst_total + total_ICMS_Acres_Subst
                    total_PIS_Total = total_PIS_Total + total_PIS
                    total_COFINS_total = total_COFINS_total + total_COFINS

                    ' Closed so that the next return material can reopen the same object.
                    rst_Itens_Detalhes.Close()

                    rst_Inventario_Itens.MoveNext()
                Loop

                ' Type 14 holds the return grand totals. Type 20 then writes the sales total, the
                ' return total and their difference. For example, sales 1000 and returns 150 give
                ' 850. When there are no return rows, neither line appears.
                Tx_String = "|14|" & CStr(total_cupons_total) & "|" & _
                                     CStr(total_Base_ICMS_total) & "|" & _
                                     CStr(total_Aliq_ICMS_total) & "|" & _
                                     CStr(total_ICMS_Acres_Subst_total) & "|" & _
                                     CStr(total_PIS_Total) & "|" & _
                                     CStr(total_COFINS_total) & "|"

                Tx_String = Tx_String & vbNewLine & "|20|" & CStr(W_VL_TOTAL_DOCUMENTOS_MATERIAL_DEVOLUCAO) & _
                            "|" & CStr(total_cupons_total) & "|" & CStr(W_VL_TOTAL_DOCUMENTOS_MATERIAL_DEVOLUCAO - total_cupons_total) & "|"

                NewFile.WriteLine(Tx_String)

            Else
                ' With no return rows, the loading indicator is ended here and ended again by the
                ' call below. Only the sales section remains in the file.
                Call Loading_Fim()
            End If

            ' Closes the return material list. It is reached on both branches, because Open always
            ' ran.
            rst_Inventario_Itens.Close()

            ' Hora de Fim
            H_Fim = Now()

            ' Pega a diferença... 
            Tempo = H_Fim.Subtract(H_Inicio)

            ' Elapsed seconds are shown below with six decimal places, taken from
            ' Tempo.TotalSeconds.
            Call Loading_Fim()

            ' The message box blocks until the user dismisses it. The writer is not closed yet, so
            ' buffered lines may still be in memory at this point.
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Logs the run in the form's TreeView. The last node is an empty spacer.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Closing the StreamWriter flushes its buffer and releases the file. Until this call,
            ' the last lines may not be on disk.
            NewFile.Close()

        Catch ex As Exception
            ' Releases the file handle on failure. The partly written file stays on disk, and any
            ' recordsets still open are left to the runtime.
            If NewFile IsNot Nothing Then
                NewFile.Close()
            End If
            Call Loading_Fim()
            ' Passes the exception message together with the current method's name and the form's
            ' name, so the error report shows where the failure occurred.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)

        End Try
    End Sub

#End Region

#Region "Desgim"


#End Region

End Class
