' Builds the SQL text that loads accounting entries together with their company branch, entity,
' history settings and the debit and credit accounts from the chart of accounts. The caller
' supplies the filter conditions and gets back the query text; nothing here runs it. The chart of
' accounts is joined twice under separate aliases, so one row can carry both the debit and the
' credit account's data.
Imports System.Windows.Forms
Imports jalneMex.ArquivosSoap
Imports jalneMex.InterfaceSapiens
Imports jalneMex.MetodosExportacao
Imports System
Imports System.Text
Imports Mivorio.Empresarial.Entidades
Imports jalneMex.ArquivosFieg
Imports jalneMex.Declaracoes
Imports Mivorio.Empresarial.Utilitarios
Imports nMivorio.Utils

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    Public Enum ProjetosSolucoes

        dalroLorCTE

    End Enum

    ''' <summary>
    ''' Each item in parametros must be a complete SQL condition, and the items are joined with AND.
    ''' For example, ["A = 1", "B = 2"] becomes "A = 1 AND B = 2". At least one item is needed
    ''' because the WHERE keyword is always written.
    ''' </summary>
    Private Function QueryCarregarLancamentos(parametros As List(Of String)) As String
        Dim sql As New Text.StringBuilder
        With sql
            .AppendLine("SELECT")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_ID,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_LANCAMENTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_ORIGEM,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_EMPRESA,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_FILIAL,")
            ' The code stored on the entry is returned as CD_CONTA_DEBITO_OLD. CD_CONTA_DEBITO
            ' comes from the joined chart row instead. Since the join matches on equal codes, both
            ' hold the same value when the account exists for that company, and CD_CONTA_DEBITO is
            ' NULL when it does not.
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_CONTA_DEBITO AS CD_CONTA_DEBITO_OLD,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_DEBITO.CD_CONTA AS CD_CONTA_DEBITO,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_DEBITO.CD_CONTA_VINCULADA AS CD_CONTA_DEBITO_VINCULADA,")
            ' Same pairing as the debit side: the stored credit code, then the code confirmed by
            ' the credit-alias join.
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_CONTA_CREDITO AS CD_CONTA_CREDITO_OLD,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_CREDITO.CD_CONTA AS CD_CONTA_CREDITO,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_CREDITO.CD_CONTA_VINCULADA AS CD_CONTA_CREDITO_VINCULADA,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_HISTORICO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DT_LANCAMENTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DS_COMPLEMENTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.NR_DOCUMENTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.VL_LANCAMENTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.VL_COTACAO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DS_TEXTO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_USUARIO,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_DEBITO.DS_CONTA AS DS_CONTA_DEBITO,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_DEBITO.X_CONTA_IMPOSTO AS ContaContabilDebitoImposto,")
            .AppendLine("TBL_CONTABIL_HISTORICO.DS_HISTORICO,")
            .AppendLine("TBL_CONTABIL_PLANO_CONTAS_CREDITO.DS_CONTA AS DS_CONTA_CREDITO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.NR_PARCELA,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.NR_PARCELAS,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_ITEM_PARCELA,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_CHAVE,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_USUARIOAT,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DT_CADASTRO,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DT_ATUALIZACAO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.CD_HISTORICO_VINCULADO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_COMPLEMENTO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_DOCUMENTO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_ENTIDADE,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_PARCELA,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_CHEQUE,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_ATIVO,")
            ' A constant empty column, so the result always has an NR_CHEQUE column even though no
            ' table supplies it.
            .AppendLine("'' AS NR_CHEQUE,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.CD_ENTIDADE,")
            .AppendLine("TBL_ENTIDADES.DS_ENTIDADE,")
            .AppendLine("TBL_EMPRESAS_FILIAIS.CD_EMPRESA_MIVORIO,")
            .AppendLine("TBL_EMPRESAS_FILIAIS.CD_FILIAL_MIVORIO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_USAR_OBSERVACOES_COMPLEMENTO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_USAR_OBSERVACAO_COMPLEMENTO_LANCAMENTO_DIARIO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_REFERENTE,")
            .AppendLine("TBL_CONTABIL_LANCAMENTOS_CTB.DS_REFERENTE,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_UTILIZAR_SEPARADOR_DADOS,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_COTACAO,")
            .AppendLine("TBL_CONTABIL_HISTORICO.X_COMPLEMENTO_NOTA_FISCAL")
            .AppendLine("FROM TBL_CONTABIL_LANCAMENTOS_CTB")
            ' Inner joins drop any entry whose company, or whose company-and-branch pair, has no
            ' matching row.
            .AppendLine("INNER JOIN TBL_EMPRESAS ON TBL_EMPRESAS.CD_EMPRESA = TBL_CONTABIL_LANCAMENTOS_CTB.CD_EMPRESA")
            .AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS ON TBL_EMPRESAS_FILIAIS.CD_EMPRESA = TBL_EMPRESAS.CD_EMPRESA AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = TBL_CONTABIL_LANCAMENTOS_CTB.CD_FILIAL")
            ' Outer joins keep entries that have no entity or history. The columns from those
            ' tables come back NULL.
            .AppendLine("LEFT OUTER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_CONTABIL_LANCAMENTOS_CTB.CD_ENTIDADE")
            .AppendLine("LEFT OUTER JOIN TBL_CONTABIL_HISTORICO ON TBL_CONTABIL_LANCAMENTOS_CTB.CD_HISTORICO = TBL_CONTABIL_HISTORICO.CD_HISTORICO")
            ' Accounts are matched by code and by the entry's company, so each company's chart is
            ' looked up separately.
            .AppendLine("LEFT OUTER JOIN TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_CREDITO ON TBL_CONTABIL_LANCAMENTOS_CTB.CD_CONTA_CREDITO = TBL_CONTABIL_PLANO_CONTAS_CREDITO.CD_CONTA AND TBL_CONTABIL_LANCAMENTOS_CTB.CD_EMPRESA = TBL_CONTABIL_PLANO_CONTAS_CREDITO.CD_EMPRESA")
            .AppendLine("LEFT OUTER JOIN TBL_CONTABIL_PLANO_CONTAS AS TBL_CONTABIL_PLANO_CONTAS_DEBITO ON TBL_CONTABIL_LANCAMENTOS_CTB.CD_CONTA_DEBITO = TBL_CONTABIL_PLANO_CONTAS_DEBITO.CD_CONTA AND TBL_CONTABIL_LANCAMENTOS_CTB.CD_EMPRESA = TBL_CONTABIL_PLANO_CONTAS_DEBITO.CD_EMPRESA")
            .AppendLine("WHERE")
            ' The conditions are inserted verbatim, so column names in them must use the table
            ' names or aliases declared above.
            .AppendLine(String.Join(" AND ", parametros))
            ' Sorting by entry code and then installment number keeps the installments of one
            ' entry next to each other, in order.
            .AppendLine("ORDER BY TBL_CONTABIL_LANCAMENTOS_CTB.CD_LANCAMENTO, TBL_CONTABIL_LANCAMENTOS_CTB.NR_PARCELA")
        End With
        ' Clauses are separated by line breaks from AppendLine, which keeps adjacent keywords
        ' apart.
        Return sql.ToString
    End Function

End Class
