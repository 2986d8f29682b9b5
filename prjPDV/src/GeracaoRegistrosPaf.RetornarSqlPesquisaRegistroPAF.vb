' Builds the SQL text for the PAF register queries of GeracaoRegistrosPaf: D2 document headers, D3
' document items, D4 item change log, E2 and E3 stock, P2 products, R01 fiscal printers and R02 Z
' reductions. Each method is a private function that only assembles and returns a string; none of
' them executes it. The D and R02 queries read the shared fields _dataInicial and _dataFinal, and
' D2 and D3 also read _versao and _davEmitido. D3 and R02 read _impressoraECF.Codigo, and E2 and
' E3 read Variaveis.Codigo_Empresa and Variaveis.Codigo_Filial, so all of these must hold valid
' values before a method is called. The values are written into the text directly, so a change in
' their type or format changes the SQL itself.
Imports System.Security.Cryptography
Imports System.Text
Imports nMivorio.Tools.Extensoes
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.Funcoes.Conversoes
Imports Mivorio.Empresarial.Design.Funcoes.Stream
Imports Mivorio.Empresarial.Design.Utips
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class GeracaoRegistrosPaf

    ''' <summary>
    ''' Returns one query with a header row per DAV in the period: orçamento rows from
    ''' SEL_PDV_DAV_EMITIDOS united with ordem de serviço rows from
    ''' SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO. Both SELECT lists must keep the same column count and
    ''' order, because UNION pairs columns by position and not by name.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFD2() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT SEL_PDV_DAV_EMITIDOS.CD_PDV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.CD_STATUS,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_CUPOM_FISCAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_CONTADOR_CUPOM_FISCAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_DAV_GERENCIAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.CD_DAV,")
        ' This literal tags the branch a row came from. Because it is the first ORDER BY key,
        ' orçamento rows come before ordem de serviço rows.
        sql.AppendLine("       'ORCAMENTO' AS DS_DAV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DS_ENTIDADE,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_CPFCNPJ_ENTIDADE,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DT_EMISSAO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.VL_TOTAL_CUPOM,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.VL_DESCONTO,")

        ' Acréscimo
        sql.AppendLine("       VL_ACRESCIMO_ITENS AS VL_ACRESCIMO,")

        ' The VL_ACRESCIMO column just above is passed through as read and can be NULL, while
        ' VL_ACRESCIMO_ITENS at the end of this list reads the same column and replaces NULL with
        ' 0.
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DT_CUPOM_FISCAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DT_LANCAMENTO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.X_ALTEROU_DADO_BANCO_PDV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.X_ALTEROU_DADO_BANCO_ORCAMENTO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.X_IMPRIMIU_DAV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.CD_IMPRESSORA,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DS_MODELO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DS_MODELO_ECF,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.DS_TIPO_ECF,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_CAIXA,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS.NR_SERIE,")

        ' Acréscimo
        sql.AppendLine("       ISNULL(VL_ACRESCIMO_ITENS, 0) AS VL_ACRESCIMO_ITENS")

        sql.AppendLine("FROM DBO.SEL_PDV_DAV_EMITIDOS")

        ' INNER JOIN keeps only DAVs whose CD_DAV has a matching CD_ORCAMENTO in TBL_ORCAMENTOS. A
        ' DAV with no such row does not appear in the result at all.
        sql.AppendLine("INNER JOIN TBL_ORCAMENTOS ON CD_ORCAMENTO = SEL_PDV_DAV_EMITIDOS.CD_DAV")

        sql.AppendLine("WHERE SEL_PDV_DAV_EMITIDOS.DT_EMISSAO BETWEEN ")
        ' Both bounds are built as dates with no time part. CDate requires _dataInicial and
        ' _dataFinal to be convertible to a date, or an exception is raised while the string is
        ' being built.
        sql.AppendLine("       CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND ")
        sql.AppendLine("       CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102) ")

        ' Only when _versao is exactly "2.00" is a status condition added. For example, with
        ' _davEmitido True the line becomes "AND ...CD_STATUS = 2", and with False it becomes "=
        ' 1". For any other version an empty line is appended and every status is returned.
        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' UNION without ALL also removes rows that are identical in every column across both
        ' branches.
        sql.AppendLine("UNION")

        ' Columns left unqualified in this branch resolve to whichever joined source holds them.
        ' Adding a table with the same column names would make them ambiguous.
        sql.AppendLine("SELECT SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_PDV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_STATUS,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.NR_CUPOM_FISCAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.NR_CONTADOR_CUPOM_FISCAL,")
        sql.AppendLine("       NR_DAV_GERENCIAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_DAV,")
        sql.AppendLine("       'ORDEMSERVICO' AS DS_DAV,")
        sql.AppendLine("       DS_ENTIDADE,")
        sql.AppendLine("       NR_CPFCNPJ_ENTIDADE,")
        sql.AppendLine("       DT_EMISSAO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.VL_TOTAL_CUPOM,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.VL_DESCONTO,")
        ' Ordens de serviço carry no surcharge here. Both surcharge columns are fixed at 0 to keep
        ' the column count and types aligned with the first branch.
        sql.AppendLine("       0 AS VL_ACRESCIMO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.DT_CUPOM_FISCAL,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.DT_LANCAMENTO,")
        sql.AppendLine("       X_ALTEROU_DADO_BANCO_PDV,")
        sql.AppendLine("       X_ALTEROU_DADO_BANCO_ORCAMENTO,")
        ' The alias gives this column the same name as the first branch's column, so readers of
        ' the result can use one name for both kinds of DAV.
        sql.AppendLine("       X_IMPRIMIU_DAV_OS AS X_IMPRIMIU_DAV,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_IMPRESSORA,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.DS_MODELO,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.DS_MODELO_ECF,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.DS_TIPO_ECF,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.NR_CAIXA,")
        sql.AppendLine("       SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.NR_SERIE,")

        ' Acréscimo
        sql.AppendLine("       0 AS VL_ACRESCIMO_ITENS")

        sql.AppendLine("FROM DBO.SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO")

        ' LEFT JOIN keeps ordens de serviço that have no matching TBL_PDV row. The TBL_PDV columns
        ' then come back NULL instead of the row being dropped.
        sql.AppendLine("LEFT JOIN TBL_PDV ON TBL_PDV.CD_PDV = SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_PDV")

        sql.AppendLine("WHERE DT_EMISSAO BETWEEN ")
        sql.AppendLine("       CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND ")
        sql.AppendLine("       CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102) ")

        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' This ORDER BY applies to the whole union, not only to the second SELECT. Rows are
        ' grouped by DS_DAV ('ORCAMENTO' sorts before 'ORDEMSERVICO', since C precedes D) and then
        ' by CD_DAV within each group.
        sql.AppendLine("  ORDER  BY DS_DAV,")
        sql.AppendLine("            CD_DAV")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the item lines of every DAV in the period, built from four united sources inside the
    ''' derived table SQL1. ORDEM separates orçamento lines (1) from ordem de serviço lines (2), and
    ''' X_DETALHE_ITEM tells the four sources apart, numbered 0 to 3.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFD3() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT ORDEM,")
        sql.AppendLine("       CD_DAV,")
        sql.AppendLine("       CD_PDV,")
        sql.AppendLine("       CD_ID,")
        sql.AppendLine("       DT_CUPOM_FISCAL,")
        sql.AppendLine("       CD_ITEM,")
        sql.AppendLine("       CD_CODBARRA,")
        sql.AppendLine("       CD_MATERIAL,")
        sql.AppendLine("       DS_MATERIAL,")
        sql.AppendLine("       DS_UNIDADE,")
        sql.AppendLine("       DT_EMISSAO,")
        sql.AppendLine("       NR_QUANTIDADE,")
        sql.AppendLine("       VL_UNITARIO,")
        sql.AppendLine("       VL_TOTAL,")
        sql.AppendLine("       VL_DESCONTO_ITEM,")

        ' Acréscimo
        sql.AppendLine("       VL_ACRESCIMO_ITEM,")

        sql.AppendLine("       VL_TOTAL_LIQUIDO,")
        sql.AppendLine("       NR_SITTRIBUTARIA_ECF,")
        sql.AppendLine("       AL_ICMS,")
        sql.AppendLine("       X_CANCELADO,")
        ' The decimal places are taken from TBL_PDV_IMPRESSORAS, meaning the printer chosen in the
        ' join below. The inner NR_CASAS_DECIMAIS_VL_UNITARIO column of SQL1 is not passed to the
        ' outer result.
        sql.AppendLine("       TBL_PDV_IMPRESSORAS.NR_CASAS_DECIMAIS_QUANTIDADE,")
        sql.AppendLine("       TBL_PDV_IMPRESSORAS.NR_CASAS_DECIMAIS_VALOR_UNITARIO,")

        ' Campos que identificam se o item é componente do produto ou não
        sql.AppendLine("       X_DETALHE_ITEM,")

        ' Campos que identificam se o item é de um serviço
        sql.AppendLine("       X_SERVICO,")
        sql.AppendLine("       AL_ISS")

        sql.AppendLine("FROM")
        ' First source: product lines of orçamentos, with ORDEM 1 and X_DETALHE_ITEM 0.
        sql.AppendLine("  (SELECT 1 AS ORDEM,")
        sql.AppendLine("          CD_DAV,")
        sql.AppendLine("          CD_PDV,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.CD_ID,")
        sql.AppendLine("          DT_CUPOM_FISCAL,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.CD_ITEM,")
        sql.AppendLine("          CD_CODBARRA,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.CD_MATERIAL,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.DS_MATERIAL,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.DS_UNIDADE,")
        sql.AppendLine("          DT_EMISSAO,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.NR_QUANTIDADE,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.VL_UNITARIO,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.VL_TOTAL,")
        sql.AppendLine("          VL_DESCONTO_ITEM,")

        ' Acréscimo
        sql.AppendLine("          ISNULL(TBL_ORCAMENTOS_ITENS.VL_ACRESCIMO, 0) AS VL_ACRESCIMO_ITEM,")

        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.VL_TOTAL_LIQUIDO,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.NR_SITTRIBUTARIA_ECF,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.AL_ICMS,")
        sql.AppendLine("          SEL_PDV_DAV_EMITIDOS_DETALHE.X_CANCELADO,")
        sql.AppendLine("          NR_CASAS_DECIMAIS_QUANTIDADE,")
        sql.AppendLine("          NR_CASAS_DECIMAIS_VL_UNITARIO,")

        ' Campos que identificam se o item é componente do produto ou não
        sql.AppendLine("          0 AS X_DETALHE_ITEM,")

        ' Campos que identificam se o item é de um serviço
        sql.AppendLine("          X_SERVICO,")
        sql.AppendLine("          AL_ISS")

        sql.AppendLine("   FROM DBO.SEL_PDV_DAV_EMITIDOS_DETALHE")

        ' Acréscimo
        sql.AppendLine("   INNER JOIN TBL_ORCAMENTOS_ITENS ON TBL_ORCAMENTOS_ITENS.CD_ORCAMENTO = SEL_PDV_DAV_EMITIDOS_DETALHE.CD_DAV")
        sql.AppendLine("   AND TBL_ORCAMENTOS_ITENS.CD_ID = SEL_PDV_DAV_EMITIDOS_DETALHE.CD_ID")
        sql.AppendLine("   AND TBL_ORCAMENTOS_ITENS.CD_ITEM = SEL_PDV_DAV_EMITIDOS_DETALHE.CD_ITEM")

        ' The same date bounds are repeated in each of the four branches, because every branch
        ' reads its own view and is filtered separately.
        sql.AppendLine("   WHERE DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102)")

        ' The status rule is the same as in D2. It has to be repeated in each branch so that all
        ' four sources are filtered alike.
        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS_DETALHE.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' Second source: service lines of orçamentos. They keep ORDEM 1 so they sort with the
        ' orçamento items, and they are marked X_DETALHE_ITEM 1.
        sql.AppendLine("   UNION SELECT 1 AS ORDEM,")
        sql.AppendLine("                CD_DAV,")
        sql.AppendLine("                CD_PDV,")
        sql.AppendLine("                CD_ID,")
        sql.AppendLine("                DT_CUPOM_FISCAL,")
        sql.AppendLine("                CD_ITEM,")
        sql.AppendLine("                CD_CODBARRA,")
        sql.AppendLine("                CD_MATERIAL,")
        sql.AppendLine("                DS_MATERIAL,")
        sql.AppendLine("                DS_UNIDADE,")
        sql.AppendLine("                DT_EMISSAO,")
        sql.AppendLine("                NR_QUANTIDADE,")
        sql.AppendLine("                VL_UNITARIO,")
        sql.AppendLine("                VL_TOTAL,")
        sql.AppendLine("                VL_DESCONTO_ITEM,")

        ' Acréscimo
        sql.AppendLine("                VL_ACRESCIMO_ITEM,")

        sql.AppendLine("                VL_TOTAL_LIQUIDO,")
        sql.AppendLine("                NR_SITTRIBUTARIA_ECF,")
        sql.AppendLine("                AL_ICMS,")
        sql.AppendLine("                X_CANCELADO,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_QUANTIDADE,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_VL_UNITARIO,")

        ' Campos que identificam se o item é componente do produto ou não
        sql.AppendLine("                1 AS X_DETALHE_ITEM,")

        ' Campos que identificam se o item é de um serviço
        sql.AppendLine("                X_SERVICO,")
        sql.AppendLine("                AL_ISS")

        sql.AppendLine("   FROM DBO.SEL_PDV_DAV_EMITIDOS_DETALHE_SERVICOS")
        sql.AppendLine("   WHERE DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102)")

        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS_DETALHE_SERVICOS.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' Third source: product lines of ordens de serviço, with ORDEM 2 and X_DETALHE_ITEM 2.
        sql.AppendLine("   UNION SELECT 2 AS ORDEM,")
        sql.AppendLine("                CD_DAV,")
        sql.AppendLine("                CD_PDV,")
        sql.AppendLine("                CD_ID,")
        sql.AppendLine("                DT_CUPOM_FISCAL,")
        sql.AppendLine("                CD_ITEM,")
        sql.AppendLine("                CD_CODBARRA,")
        sql.AppendLine("                CD_MATERIAL,")
        sql.AppendLine("                DS_MATERIAL,")
        sql.AppendLine("                DS_UNIDADE,")
        sql.AppendLine("                DT_EMISSAO,")
        sql.AppendLine("                NR_QUANTIDADE,")
        sql.AppendLine("                VL_UNITARIO,")
        sql.AppendLine("                VL_TOTAL,")
        sql.AppendLine("                VL_DESCONTO_ITEM,")

        ' Acréscimo
        sql.AppendLine("                VL_ACRESCIMO_ITEM,")

        sql.AppendLine("                VL_TOTAL_LIQUIDO,")
        sql.AppendLine("                NR_SITTRIBUTARIA_ECF,")
        sql.AppendLine("                AL_ICMS,")
        sql.AppendLine("                X_CANCELADO,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_QUANTIDADE,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_VL_UNITARIO,")

        ' Campos que identificam se o item é componente do produto ou não
        sql.AppendLine("                2 AS X_DETALHE_ITEM,")

        ' Campos que identificam se o item é de um serviço
        sql.AppendLine("                X_SERVICO,")
        sql.AppendLine("                AL_ISS")

        sql.AppendLine("   FROM DBO.SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO_DETALHE")
        sql.AppendLine("   WHERE DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102)")

        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO_DETALHE.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' Fourth source: service lines of ordens de serviço, with ORDEM 2 and X_DETALHE_ITEM 3.
        ' Because each branch has a different X_DETALHE_ITEM value, UNION can never merge rows
        ' from two different sources.
        sql.AppendLine("   UNION SELECT 2 AS ORDEM,")
        sql.AppendLine("                CD_DAV,")
        sql.AppendLine("                CD_PDV,")
        sql.AppendLine("                CD_ID,")
        sql.AppendLine("                DT_CUPOM_FISCAL,")
        sql.AppendLine("                CD_ITEM,")
        sql.AppendLine("                CD_CODBARRA,")
        sql.AppendLine("                CD_MATERIAL,")
        sql.AppendLine("                DS_MATERIAL,")
        sql.AppendLine("                DS_UNIDADE,")
        sql.AppendLine("                DT_EMISSAO,")
        sql.AppendLine("                NR_QUANTIDADE,")
        sql.AppendLine("                VL_UNITARIO,")
        sql.AppendLine("                VL_TOTAL,")
        sql.AppendLine("                VL_DESCONTO_ITEM,")

        ' Acréscimo
        sql.AppendLine("                VL_ACRESCIMO_ITEM,")

        sql.AppendLine("                VL_TOTAL_LIQUIDO,")
        sql.AppendLine("                NR_SITTRIBUTARIA_ECF,")
        sql.AppendLine("                AL_ICMS,")
        sql.AppendLine("                X_CANCELADO,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_QUANTIDADE,")
        sql.AppendLine("                NR_CASAS_DECIMAIS_VL_UNITARIO,")

        ' Campos que identificam se o item é componente do produto ou não
        sql.AppendLine("                3 AS X_DETALHE_ITEM,")

        ' Campos que identificam se o item é de um serviço
        sql.AppendLine("                X_SERVICO,")
        sql.AppendLine("                AL_ISS")

        sql.AppendLine("   FROM DBO.SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO_DETALHE_SERVICOS")

        sql.AppendLine("  WHERE DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102) ")

        sql.AppendLine(IIf(_versao = "2.00", "       AND SEL_PDV_DAV_EMITIDOS_ORDEM_SERVICO_DETALHE_SERVICOS.CD_STATUS = " & IIf(_davEmitido, "2", "1"), ""))

        ' SQL Server requires an alias on a derived table, so the outer query can select from the
        ' union only through SQL1.
        sql.AppendLine(") AS SQL1")

        ' The join condition compares the printer table only with the current printer code and
        ' never with a column of SQL1. Every item row is therefore paired with that one printer
        ' row, and if no printer has this code, the whole result is empty.
        sql.AppendLine("  INNER JOIN TBL_PDV_IMPRESSORAS ON TBL_PDV_IMPRESSORAS.CD_IMPRESSORA = " & _impressoraECF.Codigo)

        ' Sorting puts all orçamento lines (ORDEM 1) first, then all ordem de serviço lines (ORDEM
        ' 2), each by document and then by item.
        sql.AppendLine("ORDER BY ORDEM, CD_DAV, CD_ITEM")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the item change log entries whose launch date falls in the period, each tagged with
    ''' the kind of document it belongs to.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFD4() As String
        Dim sql As New StringBuilder

        ' Origem is 2 when the log row matches a row in either ordem de serviço table, and 1 when
        ' it matches neither. For example, a log row found only among TBL_ORDEM_SERVICO_SERVICOS
        ' gets 2, while one found in neither table is counted as an orçamento with 1.
        sql.AppendLine("SELECT IIF(TBL_ORDEM_SERVICO_ITENS.CD_ORDEM IS NULL ")
        sql.AppendLine("           AND TBL_ORDEM_SERVICO_SERVICOS.CD_ORDEM IS NULL, 1, 2) AS Origem, ")
        sql.AppendLine("       TBL_ORCAMENTOS_ITENS_LOG.* ")
        sql.AppendLine("FROM   DBO.TBL_ORCAMENTOS_ITENS_LOG ")

        sql.AppendLine("LEFT JOIN TBL_ORCAMENTOS_ITENS ON TBL_ORCAMENTOS_ITENS.CD_ORCAMENTO = TBL_ORCAMENTOS_ITENS_LOG.CD_ORCAMENTO")
        sql.AppendLine("          AND TBL_ORCAMENTOS_ITENS.CD_ITEM = TBL_ORCAMENTOS_ITENS_LOG.CD_ITEM ")
        ' The log stores the item's CD_ID in CD_ID_ITEM, so every join pairs CD_ID_ITEM with
        ' CD_ID.
        sql.AppendLine("          AND TBL_ORCAMENTOS_ITENS.CD_ID = TBL_ORCAMENTOS_ITENS_LOG.CD_ID_ITEM ")

        sql.AppendLine("LEFT JOIN TBL_ORDEM_SERVICO_ITENS ON TBL_ORDEM_SERVICO_ITENS.CD_ITEM = TBL_ORCAMENTOS_ITENS_LOG.CD_ITEM ")
        ' The log's CD_ORCAMENTO column is compared with CD_ORDEM here, which lets one log table
        ' hold changes to both orçamentos and ordens de serviço.
        sql.AppendLine(vbTab & "  AND TBL_ORDEM_SERVICO_ITENS.CD_ORDEM = TBL_ORCAMENTOS_ITENS_LOG.CD_ORCAMENTO ")
        sql.AppendLine("          AND TBL_ORDEM_SERVICO_ITENS.CD_ID = TBL_ORCAMENTOS_ITENS_LOG.CD_ID_ITEM ")

        sql.AppendLine("LEFT JOIN TBL_ORDEM_SERVICO_SERVICOS ON TBL_ORDEM_SERVICO_SERVICOS.CD_ITEM = TBL_ORCAMENTOS_ITENS_LOG.CD_ITEM")
        sql.AppendLine("          AND TBL_ORDEM_SERVICO_SERVICOS.CD_ORDEM = TBL_ORCAMENTOS_ITENS_LOG.CD_ORCAMENTO ")
        sql.AppendLine("          AND TBL_ORDEM_SERVICO_SERVICOS.CD_ID = TBL_ORCAMENTOS_ITENS_LOG.CD_ID_ITEM ")

        ' Style 120 turns DT_LANCAMENTO into yyyy-mm-dd text, and the first 10 characters are
        ' compared as strings. Because year, month and day have fixed widths in that order, text
        ' order matches date order. Any time of day on the final date is still included, since
        ' only the date part is compared.
        sql.AppendLine("WHERE  CONVERT(VARCHAR(10), DT_LANCAMENTO, 120) >= '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "' ")
        sql.AppendLine("       AND CONVERT(VARCHAR(10), DT_LANCAMENTO, 120) <= '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "' ")
        ' All orçamento entries (Origem 1) are listed before ordem de serviço entries (Origem 2),
        ' and each group is sorted by document code.
        sql.AppendLine("ORDER  BY ORIGEM, ")
        sql.AppendLine("       TBL_ORCAMENTOS_ITENS_LOG.CD_ORCAMENTO ASC ")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the stock rows of the current company and branch from the SEL_MATERIAIS_ESTOQUE
    ''' view.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFE2(ByVal gerarEstoqueParcial As Boolean) As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT * ")
        sql.AppendLine("FROM  SEL_MATERIAIS_ESTOQUE ")
        sql.AppendLine("WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial)

        ' The text from GerarFiltroEstoqueParcial is placed right after the WHERE condition,
        ' separated only by a space. It must therefore be text that can continue that clause.
        If gerarEstoqueParcial Then
            sql.AppendLine(" " & GerarFiltroEstoqueParcial())
        End If

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the current company and branch rows straight from TBL_MATERIAIS_ESTOQUE, with no
    ''' partial-stock option.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFE3() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT * ")
        sql.AppendLine("FROM TBL_MATERIAIS_ESTOQUE ")
        sql.AppendLine("WHERE CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " ")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the product list for the P2 register from SEL_MATERIAIS, including the stored digest
    ''' columns and the tax codes.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFP2() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT CD_MATERIAL, ")
        sql.AppendLine("       CD_CODBARRA, ")
        sql.AppendLine("       DS_MATERIAL, ")
        sql.AppendLine("       X_ALTEROU_DADO_BANCO, ")
        sql.AppendLine("       VL_VENDA, ")
        sql.AppendLine("       DS_ABREVIATURA AS DS_UNIDADE, ")
        sql.AppendLine("       NR_SITTRIBUTARIA_ECF, ")
        sql.AppendLine("       AL_ICMS_DENTRO_UF, ")
        sql.AppendLine("       CD_TIPO_ITEM, ")
        ' A NULL service flag is returned as 0, so readers of the result can treat X_SERVICO as a
        ' plain 0 or 1 value.
        sql.AppendLine("       ISNULL(X_SERVICO, 0) AS X_SERVICO, ")
        sql.AppendLine("       AL_ISS, ")

        ' Criptografia MD5
        sql.AppendLine("       DS_MD5_CD_MATERIAL, ")
        ' These digest columns are only read as stored. No hash is computed in this query.
        sql.AppendLine("       DS_MD5_DS_MATERIAL, ")
        sql.AppendLine("       DS_MD5_AL_ICMS, ")
        sql.AppendLine("       DS_MD5_VL_VENDA, ")
        sql.AppendLine("       DS_MD5_NR_SITTRIBUTARIA_ECF, ")

        ' Código CEST
        sql.AppendLine("       CD_CEST, ")

        ' Código NCM
        sql.AppendLine("       CD_NCM ")

        ' There is no WHERE clause, so every row of SEL_MATERIAIS is returned, for any company or
        ' branch the view exposes.
        sql.AppendLine("FROM   DBO.SEL_MATERIAIS")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns the registered printers that are neither SAT CF-e nor NFC-e devices, with their ECF
    ''' identification and basic software version data.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFR01() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT CD_IMPRESSORA, ")
        sql.AppendLine("       NR_SERIE, ")
        sql.AppendLine("       DS_TIPO_ECF, ")
        sql.AppendLine("       DS_MODELO, ")
        sql.AppendLine("       DS_MODELO_ECF, ")
        sql.AppendLine("       DS_VERSAO_SOFTWARE_BASICO_ECF, ")
        sql.AppendLine("       HR_VERSAO_SOFTWARE_BASICO_ECF, ")
        sql.AppendLine("       DT_VERSAO_SOFTWARE_BASICO_ECF, ")
        sql.AppendLine("       NR_CAIXA ")
        sql.AppendLine("FROM   DBO.SEL_PDV_IMPRESSORAS ")
        ' Equality with 0 also excludes rows where either flag is NULL, because a comparison with
        ' NULL is never true.
        sql.AppendLine("WHERE  X_SAT_CFE = 0 ")
        sql.AppendLine("       AND X_NFCE = 0")

        Return sql.ToString()
    End Function

    ''' <summary>
    ''' Returns every Z reduction of the current printer whose movement date falls in the period.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFR02() As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT * ")
        sql.AppendLine("FROM   DBO.SEL_PDV_REDUCAO_Z ")
        sql.AppendLine("WHERE  CD_IMPRESSORA = " & _impressoraECF.Codigo & " ")
        ' Converting DT_MOVIMENTO to DATE drops its time part before the comparison. A movement
        ' late on the final day is therefore still inside the BETWEEN range, unlike the raw
        ' datetime comparisons in D2 and D3.
        sql.AppendLine("       AND CONVERT(DATE, DT_MOVIMENTO) BETWEEN ")
        sql.AppendLine("           CONVERT(DATETIME, '" & Format(CDate(_dataInicial), "yyyy-MM-dd") & "' , 102) ")
        sql.AppendLine("       AND CONVERT(DATETIME, '" & Format(CDate(_dataFinal), "yyyy-MM-dd") & "', 102 )")

        Return sql.ToString()
    End Function

End Class
