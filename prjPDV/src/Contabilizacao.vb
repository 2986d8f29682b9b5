' Generates accounting entries (rows of TBL_CONTABIL_LANCAMENTOS_CTB) for one source record. The
' record is identified by an origin code, a launch key and, for settlements, an item and parcel
' number. Processa_Lancamento first deletes the record's earlier entries, then reads it from an
' origin-specific view and walks its accounting table's configuration rows in NR_SEQUENCIA order.
' Each configuration row resolves a credit and a debit side as a fixed account, an entity account
' found by CPF/CNPJ, or a split per material or subgroup account, and writes entries for them.
' Amounts come from a rule text whose @ placeholders AjustarRegra rewrites into a SQL expression
' that RetornarValorRegra evaluates against the origin's base table. The properties must be set
' before Processa_Lancamento, since every query is built from them.
Imports System.Reflection
Imports ADODB
Public Class Contabilizacao

    ''' <summary>
    ''' Key of the source record; depending on the origin it is matched against CD_LANCAMENTO,
    ''' CD_ENTRADA, CD_NOTA, CD_REQUISICAO or CD_TRANSFERENCIA, and it is written as CD_LANCAMENTO
    ''' on each entry.
    ''' </summary>
    Private Cd_Lancamento As Integer
    ''' <summary>
    ''' Origin code that the origin-specific Select Case blocks switch on; stored with each entry as
    ''' CD_ORIGEM and compared with the string constants below.
    ''' </summary>
    Private Cd_Origem As Integer
    ''' <summary>
    ''' Parcel item; the settlement origins (5, 6, 9) put it into their read filters, and the
    ''' cleanup filters on it for every origin outside its first list.
    ''' </summary>
    Private Cd_Item As Integer
    ''' <summary>
    ''' Parcel number, used with Cd_Item in the same settlement filters and cleanup, and to fetch
    ''' VL_PARCELA in AjustarRegra.
    ''' </summary>
    Private NroParcela As Integer

    ''' <summary>
    ''' Chooses what a per-line split groups by: the material's own account column (ProdutoServico)
    ''' or its subgroup's account column (Subgrupo).
    ''' </summary>
    Private Enum TipoOrigem
        ProdutoServico = 0
        Subgrupo = 1
    End Enum

    ''' <summary>
    ''' Side of the entry a per-line split fills; the other side stays 0 and is stored as NULL.
    ''' </summary>
    Private Enum TipoContaContabil
        Credito = 0
        Debito = 1
    End Enum

    ''' <summary>
    ''' Origin codes are strings while Cd_Origem is an Integer; Select Case and = compare them
    ''' through Visual Basic's implicit numeric conversion, so "30" matches 30.
    ''' </summary>
    Private Shared NOTAS_VENDA As String = "1"
    Private Shared LANCAMENTOS_DIARIOS_SAIDAS As String = "2"
    Private Shared LANCAMENTOS_DIARIOS_ENTRADAS As String = "3"
    Private Shared TRANSFERENCIAS_ENTRE_CONTASCORRENTES As String = "4"
    Private Shared SAIDAS_BAIXA_CONTAS_APAGAR As String = "5"
    Private Shared ENTRADAS_BAIXA_CONTAS_ARECEBER As String = "6"
    Private Shared ENTRADAS_LANCAMENTOS_CONTAS_ARECEBER As String = "7"
    Private Shared SAIDAS_LANCAMENTOS_CONTAS_APAGAR As String = "8"
    Private Shared ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO As String = "9"
    Private Shared NOTAS_COMPRAS As String = "30"
    Private Shared OUTRAS_NOTAS_ENTRADA As String = "31"
    Private Shared OUTRAS_NOTAS_SAIDA As String = "32"
    Private Shared REQUISICAO As String = "51"
    Private Shared IMPLANTACAO_SALDO_INICIAL As String = "99"

    Private Shared AVISTA As Integer = 0

    ''' <summary>
    ''' The four properties only wrap the private fields; set those the origin needs before calling
    ''' Processa_Lancamento, because no method receives them as arguments.
    ''' </summary>
    Public Property Lancamento As Integer
        Get
            Return Cd_Lancamento
        End Get
        Set(ByVal value As Integer)
            Cd_Lancamento = value
        End Set
    End Property

    Public Property Origem As Integer
        Get
            Return Cd_Origem
        End Get
        Set(ByVal value As Integer)
            Cd_Origem = value
        End Set
    End Property

    Public Property CodItem As Integer
        Get
            Return Cd_Item
        End Get
        Set(ByVal value As Integer)
            Cd_Item = value
        End Set
    End Property

    Public Property NrParcela As Integer
        Get
            Return NroParcela
        End Get
        Set(ByVal value As Integer)
            NroParcela = value
        End Set
    End Property

    ''' <summary>
    ''' Turns a configuration rule into a SQL select expression for RetornarValorRegra: placeholders
    ''' an origin lacks become 0, some are renamed to the base table's column names, and some are
    ''' replaced by sums queried here. Untouched placeholders keep their name and, once the '@' is
    ''' dropped at the end, are read as columns of that origin's base table. Origins with no case
    ''' here, such as 99, only get the final '@' and comma clean-up.
    ''' </summary>
    Private Function AjustarRegra(ValorRegra As String) As String
        ' String.Replace matches substrings, so the code replaces a longer name before a shorter
        ' one it starts with, e.g. @VL_BASE_ICMS_SUBST before @VL_BASE_ICMS and @VL_COFINS_RETIDO
        ' before @VL_COFINS; keep that order when adding names.
        Select Case Cd_Origem
            Case NOTAS_VENDA
                ' For sale notes, placeholders with no source become the literal 0, while import
                ' and retained-tax values are summed over the note's item or service rows whose
                ' CD_LANCAMENTO equals the launch key.
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", Funcoes.Sum_Campo_Tabela("VL_BASE_II", "DBO.TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_COFINS_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", Funcoes.Sum_Campo_Tabela("VL_CSLL_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ' Renamed placeholders become columns of TBL_NOTAS_FATURAMENTO once the '@' is
                ' stripped, e.g. @VL_FRETE_NF ends up as VL_FRETE.
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "@VL_DESCONTO")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "@VL_FRETE")
                ValorRegra = ValorRegra.Replace("@VL_II", Funcoes.Sum_Campo_Tabela("VL_II", "DBO.TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_INSS_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", Funcoes.Sum_Campo_Tabela("VL_IRRF_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_ISS_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_PIS_RETIDO", "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & Cd_Lancamento))
                ' The document total is only queried while the rule still holds this placeholder;
                ' on the split path GravarContabilizacaoLancamentoOrigem has already replaced it
                ' with the account group's total, so that value is kept.
                If ValorRegra.IndexOf("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS") >= 0 Then
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", retornarValorConsulta(Of Decimal)(CarregarSqlTotalItemProdutosServicos(), Decimal.Zero, False))
                End If
            ' For daily cash entries every tax, freight and settlement placeholder listed becomes
            ' 0, and @VL_TOTAL is renamed to the VL_ENTRADA column of
            ' TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS.
            Case LANCAMENTOS_DIARIOS_ENTRADAS
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ' @VL_OUTRAS comes after @VL_OUTRAS_ADICAO and @VL_OUTRAS_DEDUCOES_BAIXA so it
                ' does not rewrite their prefix.
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_ENTRADA")
            ' Same zeroing as the entry case, with @VL_TOTAL read from VL_SAIDA of the same
            ' daily-entries table.
            Case LANCAMENTOS_DIARIOS_SAIDAS
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_SAIDA")
            ' Transfers between current accounts zero the same list and read the total from
            ' VL_TRANSFERENCIA of TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS.
            Case TRANSFERENCIAS_ENTRE_CONTASCORRENTES
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_TRANSFERENCIA")
            ' Settlements of payables and receivables: taxes and note values become 0, while
            ' discount, interest, fine and total are renamed to settlement columns (@VL_TOTAL
            ' becomes VL_PAGAMENTO). Other additions, other deductions and @VL_PARCELA are left
            ' for the per-origin branch below.
            Case SAIDAS_BAIXA_CONTAS_APAGAR, ENTRADAS_BAIXA_CONTAS_ARECEBER, ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "@VL_DESCONTO")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "@VL_JURO")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "@VL_MULTA")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ' @VL_PAGAMENTO is not zeroed in this case, so both a rule's own @VL_PAGAMENTO and
                ' the renamed total read the VL_PAGAMENTO column.
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_PAGAMENTO")

                ' Origem is the property over Cd_Origem; each settlement origin gets its own
                ' column suffix (_CP for payables, _CR for receivables) and its own source for the
                ' parcel value.
                If Origem = SAIDAS_BAIXA_CONTAS_APAGAR Then
                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CP")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CP")
                    ' VL_PARCELA is fetched by Busca_Campo_Tabela for this launch and parcel
                    ' number and pasted into the rule as text, so the rule sees a literal number
                    ' rather than a column.
                    ValorRegra = ValorRegra.Replace("@VL_PARCELA", Funcoes.Busca_Campo_Tabela("", "", "VL_PARCELA", "DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & NroParcela, "", "", False))
                ElseIf Origem = ENTRADAS_BAIXA_CONTAS_ARECEBER Then
                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CR")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CR")
                    ValorRegra = ValorRegra.Replace("@VL_PARCELA", Funcoes.Busca_Campo_Tabela("", "", "VL_PARCELA", "DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & NroParcela, "", "", False))
                ElseIf Origem = ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO Then
                    ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "@VL_OUTROS_ACRESCIMOS_CR")
                    ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "@VL_OUTRAS_DEDUCOES_CR")
                    ' The invoiced-receivable settlement takes the parcel value from the same view
                    ' that CarregarSqlContabilizacao reads for this origin.
                    ValorRegra = ValorRegra.Replace("@VL_PARCELA", Funcoes.Busca_Campo_Tabela("", "", "VL_PARCELA", "DBO.SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV", "CD_LANCAMENTO = " & Cd_Lancamento & " AND NR_PARCELA = " & NroParcela, "", "", False))
                End If

                ' A plain Replace of @VL_OUTRAS would also rewrite the start of
                ' @VL_OUTRAS_DEDUCOES_CP or _CR created above, so the regex zeroes @VL_OUTRAS only
                ' when no letter, digit or underscore follows; e.g.
                ' "@VL_OUTRAS+@VL_OUTRAS_DEDUCOES_CR" becomes "0+@VL_OUTRAS_DEDUCOES_CR".
                ValorRegra = System.Text.RegularExpressions.Regex.Replace(ValorRegra, "@VL_OUTRAS(?!\w)", "0")
            ' Payable and receivable title launches zero every listed value except @VL_TOTAL,
            ' which reads VL_TITULO from the title table.
            Case SAIDAS_LANCAMENTOS_CONTAS_APAGAR, ENTRADAS_LANCAMENTOS_CONTAS_ARECEBER
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "@VL_TITULO")
            ' Purchase notes: retained taxes are summed from the retained-tax table by CD_ENTRADA,
            ' and products and services are summed separately from the items view as quantity
            ' times unit price.
            Case NOTAS_COMPRAS
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_COFINS", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", Funcoes.Sum_Campo_Tabela("VL_CSLL", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "@VL_DESCONTO")
                ' Freight renames point at the VL_FRETEAP and VL_FRETENF columns of
                ' TBL_COMPRAS_NOTAFISCAL_ENTRADA.
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "@VL_FRETEAP")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "@VL_FRETENF")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_INSS", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", Funcoes.Sum_Campo_Tabela("VL_IRRF", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_ISSQN", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", Funcoes.Sum_Campo_Tabela("VL_PIS", "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", Funcoes.Sum_Campo_Tabela("NR_QUANTIDADE * VL_UNITARIO", "DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS", "CD_ENTRADA = " & Cd_Lancamento & " AND X_SERVICO = 0"))
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", Funcoes.Sum_Campo_Tabela("NR_QUANTIDADE * VL_UNITARIO", "DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS", "CD_ENTRADA = " & Cd_Lancamento & " AND X_SERVICO = 1"))

                ' Must run before the @VL_TOTAL replacement below, which would otherwise turn the
                ' start of @VL_TOTAL_ITEM_PRODUTOS_SERVICOS into 0 and leave
                ' "0_ITEM_PRODUTOS_SERVICOS".
                If ValorRegra.IndexOf("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS") >= 0 Then
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", retornarValorConsulta(Of Decimal)(CarregarSqlTotalItemProdutosServicos(), Decimal.Zero, False))
                End If

                ' For purchase notes the document total is forced to 0, so amounts come from the
                ' other placeholders.
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "0")
            ' Other issued notes, in and out: customs value and IOF are summed from the note's
            ' items by CD_NOTA; tax placeholders such as @VL_ICMS, @VL_PIS and @VL_TOTAL are not
            ' touched and so read the TBL_NOTAS_EMITIDAS columns of those names.
            Case OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", Funcoes.Sum_Campo_Tabela("VL_ADUANEIRO", "DBO.TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "@VL_DESCONTO")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "@VL_FRETEAP")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "@VL_FRETE")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", Funcoes.Sum_Campo_Tabela("VL_IOF", "DBO.TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA = " & Cd_Lancamento))
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")

                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")

                ' As in the other note cases, the document total fills the placeholder only when
                ' the split path has not already done so.
                If ValorRegra.IndexOf("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS") >= 0 Then
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", retornarValorConsulta(Of Decimal)(CarregarSqlTotalItemProdutosServicos(), Decimal.Zero, False))
                End If
            ' Requisitions zero every value placeholder listed; an amount can come from the
            ' item/service total or from placeholders not listed here.
            Case REQUISICAO
                ValorRegra = ValorRegra.Replace("@VL_ADUANEIRO", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_BASE_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_COFINS", "0")
                ValorRegra = ValorRegra.Replace("@VL_CSLL_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_ITENS", "0")
                ValorRegra = ValorRegra.Replace("@VL_DESCONTO_RATEADO", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_AP", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_FOB", "0")
                ValorRegra = ValorRegra.Replace("@VL_FRETE_NF", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS_SUBST", "0")
                ValorRegra = ValorRegra.Replace("@VL_ICMS", "0")
                ValorRegra = ValorRegra.Replace("@VL_II", "0")
                ValorRegra = ValorRegra.Replace("@VL_INSS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_IOF", "0")
                ValorRegra = ValorRegra.Replace("@VL_IPI", "0")
                ValorRegra = ValorRegra.Replace("@VL_IRRF_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_ISS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_JUROS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_MULTA_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_ADICAO", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS_DEDUCOES_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTRAS", "0")
                ValorRegra = ValorRegra.Replace("@VL_OUTROS_ACRESCIMOS_BAIXA", "0")
                ValorRegra = ValorRegra.Replace("@VL_PAGAMENTO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS_RETIDO", "0")
                ValorRegra = ValorRegra.Replace("@VL_PIS", "0")
                ValorRegra = ValorRegra.Replace("@VL_PRODUTOS", "0")
                ValorRegra = ValorRegra.Replace("@VL_SEGURO", "0")
                ValorRegra = ValorRegra.Replace("@VL_SERVICOS", "0")
                ' The item total is substituted before @VL_TOTAL is zeroed on the next statement,
                ' for the same prefix reason as in purchase notes.
                If ValorRegra.IndexOf("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS") >= 0 Then
                    ValorRegra = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", retornarValorConsulta(Of Decimal)(CarregarSqlTotalItemProdutosServicos(), Decimal.Zero, False))
                End If
                ValorRegra = ValorRegra.Replace("@VL_TOTAL", "0")
        End Select

        ' Strip every '@' so remaining placeholders become bare column names, e.g. "@VL_ICMS*0,5"
        ' becomes "VL_ICMS*0,5".
        ValorRegra = ValorRegra.Replace("@", "")
        ' Every comma becomes a dot, so decimals written or pasted with a comma are valid SQL
        ' literals: "VL_ICMS*0,5" becomes "VL_ICMS*0.5". Any other comma in the rule is turned
        ' into a dot as well.
        ValorRegra = ValorRegra.Replace(",", ".")

        Return ValorRegra
    End Function

    ''' <summary>
    ''' Builds the query that loads the source record from the origin's accounting view; returns an
    ''' empty string for origins without a view, such as 99, which Processa_Lancamento treats as
    ''' nothing to post.
    ''' </summary>
    Private Function CarregarSqlContabilizacao() As String
        Dim SqlFiltros As String = ""
        Dim SqlContabilizacao As String = ""
        Dim SqlObjeto As String = ""
        Select Case Cd_Origem
            Case NOTAS_VENDA
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_NOTAS_FATURAMENTO"
            Case LANCAMENTOS_DIARIOS_SAIDAS
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_LANCAMENTOS_DIARIOS_SAIDA"
            Case LANCAMENTOS_DIARIOS_ENTRADAS
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_LANCAMENTOS_DIARIOS_ENTRADA"
            Case TRANSFERENCIAS_ENTRE_CONTASCORRENTES
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTA_CORRENTE_TRANSFERENCIAS"
            Case NOTAS_COMPRAS
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_NOTAS_COMPRA"
            Case OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_NOTAS_EMITIDAS"
            Case REQUISICAO
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_REQUISICOES"
            Case SAIDAS_BAIXA_CONTAS_APAGAR
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR_BAIXAS"
            Case SAIDAS_LANCAMENTOS_CONTAS_APAGAR
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR"
            Case ENTRADAS_BAIXA_CONTAS_ARECEBER
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS"
            Case ENTRADAS_LANCAMENTOS_CONTAS_ARECEBER
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER"
            Case ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO
                SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV"
        End Select

        If SqlObjeto <> "" Then
            ' Settlements are narrowed to one parcel item; e.g. origin 5, launch 120, item 3,
            ' parcel 2 gives "SELECT * FROM
            ' SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_PAGAR_BAIXAS WHERE CD_LANCAMENTO = 120
            ' AND CD_ITEM_PARCELA = 3 AND NR_PARCELA = 2".
            If Contains(Cd_Origem.ToString, {SAIDAS_BAIXA_CONTAS_APAGAR, ENTRADAS_BAIXA_CONTAS_ARECEBER, ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO}) Then
                SqlFiltros = String.Format("AND CD_ITEM_PARCELA = {0} AND NR_PARCELA = {1}", Cd_Item, NroParcela)
            End If

            ' For other origins the {2} slot is empty and the query filters by CD_LANCAMENTO
            ' alone.
            SqlContabilizacao = String.Format("SELECT * FROM {0} WHERE CD_LANCAMENTO = {1} {2}", SqlObjeto, Cd_Lancamento, SqlFiltros)
        End If

        Return SqlContabilizacao
    End Function

    ''' <summary>
    ''' Builds a query returning one row per accounting account with the summed line value of the
    ''' document's items and services, used to split an entry across accounts set on materials or
    ''' their subgroups. For origins other than notes and requisitions it returns an empty string,
    ''' and GravarContabilizacaoLancamentoOrigem then writes nothing.
    ''' </summary>
    Private Function CarregarSqlContabilizacaoLancamentoOrigem(Origem As TipoOrigem, TipoConta As TipoContaContabil) As String
        Dim Sql As New Text.StringBuilder
        If Contains(Cd_Origem.ToString, {NOTAS_COMPRAS, NOTAS_VENDA, OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA, REQUISICAO}) Then
            Dim CampoCodigoLancamento As String = ""
            Dim CampoContaContabil As String = ""
            Dim ObjetoItens As String = ""
            Dim ObjetoServicos As String = ""
            ' Each origin names its own key column and line tables; purchase notes have no service
            ' table, so the UNION part is skipped for them.
            Select Case Cd_Origem
                Case NOTAS_COMPRAS
                    CampoCodigoLancamento = "CD_ENTRADA"
                    ObjetoItens = "TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS"
                    ObjetoServicos = ""
                Case NOTAS_VENDA
                    CampoCodigoLancamento = "CD_LANCAMENTO"
                    ObjetoItens = "TBL_NOTAS_FATURAMENTO_ITENS"
                    ObjetoServicos = "TBL_NOTAS_FATURAMENTO_SERVICOS"
                Case OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA
                    CampoCodigoLancamento = "CD_NOTA"
                    ObjetoItens = "TBL_NOTAS_EMITIDAS_ITENS"
                    ObjetoServicos = "TBL_NOTAS_EMITIDAS_SERVICOS"
                Case REQUISICAO
                    CampoCodigoLancamento = "CD_REQUISICAO"
                    ObjetoItens = "TBL_REQUISICAO_ITENS"
                    ObjetoServicos = "TBL_REQUISICAO_SERVICOS"
            End Select

            ' Credit reads CD_CONTA_CTB_APRAZO whether the split is per material or per subgroup;
            ' debit reads CD_CONTA_CONTABIL_DESPESA from the material or CD_CONTA_CONTABIL_DEBITO
            ' from the subgroup.
            If TipoConta = TipoContaContabil.Credito Then
                CampoContaContabil = "CD_CONTA_CTB_APRAZO"
            ElseIf Origem = TipoOrigem.ProdutoServico Then
                CampoContaContabil = "CD_CONTA_CONTABIL_DESPESA"
            Else
                CampoContaContabil = "CD_CONTA_CONTABIL_DEBITO"
            End If

            ' The outer query re-groups by account, so lines whose materials or subgroups share an
            ' account merge: materials A (100) and B (50) both on account 3101 give inner rows 100
            ' and 50 and one outer row with VALOR_TOTAL 150.
            Sql.Append("SELECT SUM(LANCAMENTOS.VL_TOTAL) AS VALOR_TOTAL, ")
            Sql.Append("       LANCAMENTOS.CD_CONTA_CONTABIL ")
            Sql.Append("  FROM ( ")

            If Origem = TipoOrigem.ProdutoServico Then
                Sql.Append(String.Format("SELECT MATERIAIS.{0} AS CD_CONTA_CONTABIL, ", CampoContaContabil))
                Sql.Append("        SUM(LANCAMENTO_ITENS.VL_TOTAL) AS VL_TOTAL ")
                Sql.Append(String.Format("  FROM {0} LANCAMENTO_ITENS ", ObjetoItens))
                Sql.Append("  INNER JOIN TBL_MATERIAIS MATERIAIS ")
                Sql.Append("     ON MATERIAIS.CD_MATERIAL = LANCAMENTO_ITENS.CD_MATERIAL ")
                Sql.Append(String.Format(" WHERE LANCAMENTO_ITENS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))
                ' Lines whose material has no account in the chosen column are left out, so their
                ' value is not posted on this path.
                Sql.Append(String.Format("   AND MATERIAIS.{0} IS NOT NULL ", CampoContaContabil))
                Sql.Append(String.Format(" GROUP BY MATERIAIS.CD_MATERIAL, MATERIAIS.{0} ", CampoContaContabil))

                ' Service lines are looked up in TBL_MATERIAIS by CD_SERVICO and take their
                ' account from the same column as materials.
                If Not ObjetoServicos.Equals("") Then
                    Sql.Append(" UNION ALL ")
                    Sql.Append(String.Format("SELECT MATERIAIS.{0} AS CD_CONTA_CONTABIL, ", CampoContaContabil))
                    Sql.Append("        SUM(LANCAMENTO_SERVICOS.VL_TOTAL) AS VL_TOTAL ")
                    Sql.Append(String.Format("  FROM {0} LANCAMENTO_SERVICOS ", ObjetoServicos))
                    Sql.Append("  INNER JOIN TBL_MATERIAIS MATERIAIS ")
                    Sql.Append("     ON MATERIAIS.CD_MATERIAL = LANCAMENTO_SERVICOS.CD_SERVICO ")
                    Sql.Append(String.Format(" WHERE LANCAMENTO_SERVICOS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))
                    Sql.Append(String.Format("   AND MATERIAIS.{0} IS NOT NULL ", CampoContaContabil))
                    Sql.Append(String.Format(" GROUP BY MATERIAIS.CD_MATERIAL, MATERIAIS.{0} ", CampoContaContabil))
                End If
            Else
                ' Subgroup variant: the account comes from TBL_MATERIAIS_SUBGRUPO, reached through
                ' the material's CD_SUBGRUPO.
                Sql.Append(String.Format("SELECT SUBGRUPO.{0} AS CD_CONTA_CONTABIL, ", CampoContaContabil))
                Sql.Append("        SUM(LANCAMENTO_ITENS.VL_TOTAL) AS VL_TOTAL ")
                Sql.Append(String.Format("  FROM {0} LANCAMENTO_ITENS ", ObjetoItens))
                Sql.Append("  INNER JOIN TBL_MATERIAIS MATERIAIS ")
                Sql.Append("     ON MATERIAIS.CD_MATERIAL = LANCAMENTO_ITENS.CD_MATERIAL ")
                Sql.Append("  INNER JOIN TBL_MATERIAIS_SUBGRUPO SUBGRUPO ")
                Sql.Append("     ON SUBGRUPO.CD_SUBGRUPO = MATERIAIS.CD_SUBGRUPO ")
                Sql.Append(String.Format(" WHERE LANCAMENTO_ITENS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))
                Sql.Append(String.Format("   AND SUBGRUPO.{0} IS NOT NULL ", CampoContaContabil))
                Sql.Append(String.Format(" GROUP BY SUBGRUPO.CD_SUBGRUPO, SUBGRUPO.{0} ", CampoContaContabil))

                If Not ObjetoServicos.Equals("") Then
                    Sql.Append(" UNION ALL ")
                    Sql.Append(String.Format("SELECT SUBGRUPO.{0} AS CD_CONTA_CONTABIL, ", CampoContaContabil))
                    Sql.Append("        SUM(LANCAMENTO_SERVICOS.VL_TOTAL) AS VL_TOTAL ")
                    Sql.Append(String.Format("  FROM {0} LANCAMENTO_SERVICOS ", ObjetoServicos))
                    Sql.Append("  INNER JOIN TBL_MATERIAIS MATERIAIS ")
                    Sql.Append("     ON MATERIAIS.CD_MATERIAL = LANCAMENTO_SERVICOS.CD_SERVICO ")
                    Sql.Append("  INNER JOIN TBL_MATERIAIS_SUBGRUPO SUBGRUPO ")
                    Sql.Append("     ON SUBGRUPO.CD_SUBGRUPO = MATERIAIS.CD_SUBGRUPO ")
                    Sql.Append(String.Format(" WHERE LANCAMENTO_SERVICOS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))
                    Sql.Append(String.Format("   AND SUBGRUPO.{0} IS NOT NULL ", CampoContaContabil))
                    Sql.Append(String.Format(" GROUP BY SUBGRUPO.CD_SUBGRUPO, SUBGRUPO.{0} ", CampoContaContabil))
                End If
            End If

            Sql.Append("       ) LANCAMENTOS ")
            Sql.Append(" GROUP BY LANCAMENTOS.CD_CONTA_CONTABIL")
        End If

        Return Sql.ToString
    End Function

    Private Function CarregarSqlTotalItemProdutosServicos() As String
        Dim Sql As New Text.StringBuilder
        Dim CampoCodigoLancamento As String = ""
        Dim ObjetoItens As String = ""
        Dim ObjetoServicos As String = ""
        Select Case Cd_Origem
            Case NOTAS_COMPRAS
                CampoCodigoLancamento = "CD_ENTRADA"
                ObjetoItens = "TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS"
                ObjetoServicos = ""
            Case NOTAS_VENDA
                CampoCodigoLancamento = "CD_LANCAMENTO"
                ObjetoItens = "TBL_NOTAS_FATURAMENTO_ITENS"
                ObjetoServicos = "TBL_NOTAS_FATURAMENTO_SERVICOS"
            Case OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA
                CampoCodigoLancamento = "CD_NOTA"
                ObjetoItens = "TBL_NOTAS_EMITIDAS_ITENS"
                ObjetoServicos = "TBL_NOTAS_EMITIDAS_SERVICOS"
            Case REQUISICAO
                CampoCodigoLancamento = "CD_REQUISICAO"
                ObjetoItens = "TBL_REQUISICAO_ITENS"
                ObjetoServicos = "TBL_REQUISICAO_SERVICOS"
        End Select

        ' Each inner SUM returns one row even with no lines (NULL then), and the outer SUM skips
        ' NULLs; e.g. items 80 and services 20 give 100, items 80 and no services give 80.
        Sql.Append("SELECT SUM(LANCAMENTOS.VL_TOTAL) ")
        Sql.Append("  FROM ( ")
        Sql.Append("          SELECT SUM(LANCAMENTO_ITENS.VL_TOTAL) AS VL_TOTAL ")
        Sql.Append(String.Format("            FROM {0} LANCAMENTO_ITENS ", ObjetoItens))
        Sql.Append(String.Format("           WHERE LANCAMENTO_ITENS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))

        ' Purchase notes have no service table, so their total covers items only.
        If Not ObjetoServicos.Equals("") Then
            Sql.Append("        UNION ALL ")
            Sql.Append("      SELECT SUM(LANCAMENTO_SERVICOS.VL_TOTAL) AS VL_TOTAL ")
            Sql.Append(String.Format("        FROM {0} LANCAMENTO_SERVICOS ", ObjetoServicos))
            Sql.Append(String.Format("       WHERE LANCAMENTO_SERVICOS.{0} = {1} ", CampoCodigoLancamento, Cd_Lancamento))
        End If

        Sql.Append("       ) LANCAMENTOS ")

        Return Sql.ToString
    End Function

    ''' <summary>
    ''' Posts the source record: reads the configuration rows of its CD_TABELA_CONTABIL for its
    ''' company and, for each, resolves a credit and a debit side and writes the entries. All
    ''' TbLancamento fields come from its current row, which this method does not move.
    ''' </summary>
    Private Sub ContabilizarLancamento(TbLancamento As Recordset)
        ' A record with no accounting table posts nothing; the cleanup already done by
        ' Processa_Lancamento still stands.
        If Not IsDBNull(TbLancamento.Fields("CD_TABELA_CONTABIL").Value) Then
            Dim TbTabelaContabil As New Recordset

            Try
                Dim ContaCredito As Long
                Dim ContaDebito As Long
                ' NR_SEQUENCIA order fixes the order in which entries are inserted.
                Dim SqlTabelaContabil As String = String.Format("SELECT * FROM DBO.SEL_CONTABIL_TABELA_CONTABIL_CONFIGURACAO_MULTIPLA WHERE CD_TABELA_CONTABIL = {0} AND CD_EMPRESA = {1} ORDER BY NR_SEQUENCIA", TbLancamento.Fields("CD_TABELA_CONTABIL").Value, TbLancamento.Fields("CD_EMPRESA").Value)
                TbTabelaContabil.ActiveConnection = CnBanco
                TbTabelaContabil.CursorLocation = CursorLocationEnum.adUseClient
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, "Contabilizar", TbTabelaContabil, SqlTabelaContabil)

                If TbTabelaContabil.RecordCount > 0 Then
                    While Not TbTabelaContabil.EOF
                        ' Reset per configuration row so an account from the previous row does not
                        ' carry over; ContaEntidade is not reset but is assigned before each use.
                        ContaCredito = 0
                        ContaDebito = 0
                        Dim ContaEntidade As Long
                        Dim Regra As String = StringValue(TbTabelaContabil.Fields("DS_REGRA"), "")

                        ' Credit origin codes: 1 takes the fixed CD_CONTA_CREDITO; 2 and 3 take
                        ' the entity's account; 4 and 5 split per material or per subgroup account
                        ' and write at once. Any other code leaves the credit side at 0.
                        Select Case LongValue(TbTabelaContabil.Fields("CD_ORIGEM_CREDITO"), 0L)
                            Case 1
                                ContaCredito = LongValue(TbTabelaContabil.Fields("CD_CONTA_CREDITO"), 0L)
                            Case 2, 3
                                ' Code 2 looks up the entity account with X_ATRIBUTO 1 and code 3
                                ' with X_ATRIBUTO 2.
                                ContaEntidade = CLng(IIf(TbTabelaContabil.Fields("CD_ORIGEM_CREDITO").Value = 2, 1, 2))
                                ContaCredito = RetornarContaContabilEntidade(TbLancamento.Fields("CD_EMPRESA").Value, TbLancamento.Fields("CD_ENTIDADE").Value, ContaEntidade)
                            Case 4
                                ' The split writes its own credit-only entries now and leaves
                                ' ContaCredito at 0, so the combined entry below carries only the
                                ' debit side, if any.
                                GravarContabilizacaoLancamentoOrigem(TipoOrigem.ProdutoServico, TipoContaContabil.Credito, TbLancamento, Regra, TbTabelaContabil.Fields("CD_HISTORICO_PADRAO").Value, TbTabelaContabil.Fields("DS_HISTORICO_PADRAO").Value)
                            Case 5
                                GravarContabilizacaoLancamentoOrigem(TipoOrigem.Subgrupo, TipoContaContabil.Credito, TbLancamento, Regra, TbTabelaContabil.Fields("CD_HISTORICO_PADRAO").Value, TbTabelaContabil.Fields("DS_HISTORICO_PADRAO").Value)
                        End Select

                        ' Debit uses the same codes, with CD_CONTA_DEBITO for the fixed case.
                        Select Case LongValue(TbTabelaContabil.Fields("CD_ORIGEM_DEBITO"), 0L)
                            Case 1
                                ContaDebito = LongValue(TbTabelaContabil.Fields("CD_CONTA_DEBITO"), 0L)
                            Case 2, 3
                                ContaEntidade = CLng(IIf(TbTabelaContabil.Fields("CD_ORIGEM_DEBITO").Value = 2, 1, 2))
                                ContaDebito = RetornarContaContabilEntidade(TbLancamento.Fields("CD_EMPRESA").Value, TbLancamento.Fields("CD_ENTIDADE").Value, ContaEntidade)
                            Case 4
                                ' A debit split writes debit-only entries; if the credit side was
                                ' also a split, both sides are written separately and no combined
                                ' entry follows.
                                GravarContabilizacaoLancamentoOrigem(TipoOrigem.ProdutoServico, TipoContaContabil.Debito, TbLancamento, Regra, TbTabelaContabil.Fields("CD_HISTORICO_PADRAO").Value, TbTabelaContabil.Fields("DS_HISTORICO_PADRAO").Value)
                            Case 5
                                GravarContabilizacaoLancamentoOrigem(TipoOrigem.Subgrupo, TipoContaContabil.Debito, TbLancamento, Regra, TbTabelaContabil.Fields("CD_HISTORICO_PADRAO").Value, TbTabelaContabil.Fields("DS_HISTORICO_PADRAO").Value)
                        End Select

                        ' One entry holds both sides when both are fixed or entity accounts; e.g.
                        ' credit code 1 on account 500 with debit code 4 gives per-account debit
                        ' entries from the split plus one credit-only entry on 500, both valued by
                        ' the same rule.
                        If ContaCredito > 0 OrElse ContaDebito > 0 Then
                            GravarContabilizacaoLancamento(TbLancamento, ContaCredito, ContaDebito, Regra, TbTabelaContabil.Fields("CD_HISTORICO_PADRAO").Value, TbTabelaContabil.Fields("DS_HISTORICO_PADRAO").Value)
                        End If

                        TbTabelaContabil.MoveNext()
                    End While
                End If
            Catch ex As Exception
                Trata_Erros(String.Format("ex.Message {0}Natureza do Evento: {1}", vbCrLf, MethodBase.GetCurrentMethod.Name), "", Nothing)
            Finally
                ' The configuration recordset is closed whether or not posting failed.
                If TbTabelaContabil.State = ObjectStateEnum.adStateOpen Then TbTabelaContabil.Close()
                TbTabelaContabil = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Inserts one row into TBL_CONTABIL_LANCAMENTOS_CTB, copying identity, company, date, document
    ''' and user fields from the source row and valuing it by the rule. An account of 0 or less is
    ''' stored as NULL, so a one-sided entry has NULL on the other side. Errors go to Trata_Erros,
    ''' so one failed insert does not stop the caller's loop.
    ''' </summary>
    Private Sub GravarContabilizacaoLancamento(ByRef TbLancamento As Recordset, ContaContabilCredito As Long, ContaContabilDebito As Long, ValorRegra As String, CodigoHistorico As Long, DescricaoHistorico As String)
        Dim TbContabilizacao As New Recordset
        ' CD_ID = -1 opens the table's shape with no rows to add into; the insert happens only
        ' when that query comes back empty.
        Dim SqlContabilizacao As String = "SELECT * FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE (CD_ID = -1)"
        Try
            TbContabilizacao.ActiveConnection = CnBanco
            TbContabilizacao.CursorLocation = CursorLocationEnum.adUseClient
            TbContabilizacao.Open(SqlContabilizacao, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            If TbContabilizacao.RecordCount <= 0 Then
                TbContabilizacao.AddNew()
                TbContabilizacao.Fields("CD_LANCAMENTO").Value = Cd_Lancamento
                TbContabilizacao.Fields("CD_ORIGEM").Value = Cd_Origem
                TbContabilizacao.Fields("CD_HISTORICO").Value = CodigoHistorico
                TbContabilizacao.Fields("DS_COMPLEMENTO").Value = DescricaoHistorico
                TbContabilizacao.Fields("CD_ENTIDADE").Value = TbLancamento.Fields("CD_ENTIDADE").Value
                TbContabilizacao.Fields("NR_PARCELA").Value = TbLancamento.Fields("NR_PARCELA").Value
                TbContabilizacao.Fields("CD_ITEM_PARCELA").Value = TbLancamento.Fields("CD_ITEM_PARCELA").Value
                TbContabilizacao.Fields("CD_EMPRESA").Value = TbLancamento.Fields("CD_EMPRESA").Value
                TbContabilizacao.Fields("CD_FILIAL").Value = TbLancamento.Fields("CD_FILIAL").Value
                TbContabilizacao.Fields("DT_LANCAMENTO").Value = TbLancamento.Fields("DT_LANCAMENTO").Value
                TbContabilizacao.Fields("NR_DOCUMENTO").Value = TbLancamento.Fields("NR_DOCUMENTO").Value
                TbContabilizacao.Fields("CD_USUARIO").Value = TbLancamento.Fields("CD_USUARIO").Value
                TbContabilizacao.Fields("CD_USUARIOAT").Value = TbLancamento.Fields("CD_USUARIOAT").Value

                If ContaContabilCredito > 0 Then
                    TbContabilizacao.Fields("CD_CONTA_CREDITO").Value = ContaContabilCredito
                Else
                    TbContabilizacao.Fields("CD_CONTA_CREDITO").Value = DBNull.Value
                End If

                If ContaContabilDebito > 0 Then
                    TbContabilizacao.Fields("CD_CONTA_DEBITO").Value = ContaContabilDebito
                Else
                    TbContabilizacao.Fields("CD_CONTA_DEBITO").Value = DBNull.Value
                End If

                ' An empty rule posts the source row's VL_TOTAL as text with a dot decimal; on the
                ' split path the group total enters only through the rule placeholder, so an empty
                ' rule posts the full VL_TOTAL for each account row.
                If ValorRegra = "" Then
                    TbContabilizacao.Fields("VL_LANCAMENTO").Value = TbLancamento.Fields("VL_TOTAL").Value.ToString.Replace(",", ".")
                Else
                    ' Otherwise the rule is rewritten by AjustarRegra and evaluated against the
                    ' origin's base table.
                    TbContabilizacao.Fields("VL_LANCAMENTO").Value = RetornarValorRegra(ValorRegra, TbLancamento)
                End If

                TbContabilizacao.Update()
            End If
        Catch ex As Exception
            Trata_Erros(String.Format("{0} {1}Natureza do Evento: {2}", ex.Message, vbCrLf, MethodBase.GetCurrentMethod.Name), "", Nothing)
        Finally
            If TbContabilizacao.State = ObjectStateEnum.adStateOpen Then TbContabilizacao.Close()
            TbContabilizacao = Nothing
        End Try
    End Sub

    Private Sub GravarContabilizacaoLancamentoOrigem(Origem As TipoOrigem, TipoConta As TipoContaContabil, ByRef TbLancamento As Recordset, ValorRegra As String, CodigoHistorico As Long, DescricaoHistorico As String)
        Dim TbContabilizacao As New Recordset
        Try
            ' An empty query means the origin has no line tables to split by, and nothing is
            ' written.
            Dim SqlContabilizacao As String = CarregarSqlContabilizacaoLancamentoOrigem(Origem, TipoConta)

            If Not SqlContabilizacao.Equals("") Then
                TbContabilizacao.ActiveConnection = CnBanco
                TbContabilizacao.CursorLocation = CursorLocationEnum.adUseClient
                TbContabilizacao.Open(SqlContabilizacao, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                If TbContabilizacao.RecordCount > 0 Then
                    While Not TbContabilizacao.EOF
                        Dim ContaContabilCredito As Long = 0
                        Dim ContaContabilDebito As Long = 0

                        ' Only the side named by TipoConta gets the row's account; the other stays
                        ' 0 and is stored as NULL.
                        If TipoConta = TipoContaContabil.Credito Then
                            ContaContabilCredito = CLng(TbContabilizacao.Fields("CD_CONTA_CONTABIL").Value)
                        Else
                            ContaContabilDebito = CLng(TbContabilizacao.Fields("CD_CONTA_CONTABIL").Value)
                        End If

                        ' Substitution must happen here, before AjustarRegra runs inside
                        ' GravarContabilizacaoLancamento, which would otherwise fill the
                        ' placeholder with the whole document total; e.g.
                        ' "@VL_ICMS*@VL_TOTAL_ITEM_PRODUTOS_SERVICOS/@VL_TOTAL" for an account row
                        ' of 150 becomes "@VL_ICMS*150/@VL_TOTAL". A comma decimal in the pasted
                        ' value is turned into a dot later by AjustarRegra.
                        Dim PctPorItem As String = ValorRegra.Replace("@VL_TOTAL_ITEM_PRODUTOS_SERVICOS", TbContabilizacao.Fields("VALOR_TOTAL").Value)
                        GravarContabilizacaoLancamento(TbLancamento, ContaContabilCredito, ContaContabilDebito, PctPorItem, CodigoHistorico, DescricaoHistorico)

                        TbContabilizacao.MoveNext()
                    End While
                End If
            End If
        Catch ex As Exception
            Trata_Erros(String.Format("ex.Message {0}Natureza do Evento: {1}", vbCrLf, MethodBase.GetCurrentMethod.Name), "", Nothing)
        Finally
            If TbContabilizacao.State = ObjectStateEnum.adStateOpen Then TbContabilizacao.Close()
            TbContabilizacao = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes entries previously written for this source, so rerunning Processa_Lancamento
    ''' replaces them instead of adding duplicates.
    ''' </summary>
    Private Sub LimparLancamentoContabilizado()
        Try
            Select Case Origem
                ' These origins delete every entry of the launch and origin.
                Case LANCAMENTOS_DIARIOS_ENTRADAS, LANCAMENTOS_DIARIOS_SAIDAS, TRANSFERENCIAS_ENTRE_CONTASCORRENTES, NOTAS_COMPRAS, OUTRAS_NOTAS_ENTRADA, OUTRAS_NOTAS_SAIDA, REQUISICAO, SAIDAS_LANCAMENTOS_CONTAS_APAGAR, ENTRADAS_LANCAMENTOS_CONTAS_ARECEBER
                    ConexaoBd.CnBanco.Execute(String.Format("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = {0} AND CD_ORIGEM = {1}", Cd_Lancamento, Cd_Origem))
                ' Every origin not listed above, the three settlement codes but also 1 and 99,
                ' deletes only rows of the current parcel number and item, so Cd_Item and
                ' NroParcela must be set for them.
                Case Else
                    ConexaoBd.CnBanco.Execute(String.Format("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = {0} AND CD_ORIGEM = {1} AND NR_PARCELA = {2} AND CD_ITEM_PARCELA = {3}", Cd_Lancamento, Cd_Origem, NroParcela, Cd_Item))
            End Select
        Catch ex As Exception
            Trata_Erros(String.Format("ex.Message {0}Natureza do Evento: {1}", vbCrLf, MethodBase.GetCurrentMethod.Name), "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point: clears earlier entries, loads the source record for the set origin and
    ''' posts it. Errors at any step go to Trata_Erros and are not rethrown.
    ''' </summary>
    Public Sub Processa_Lancamento()
        Dim TbLancamento As New Recordset
        Try
            ' Cleanup runs before the query is built, so even an origin with no view or a source
            ' with no rows ends with its earlier entries removed.
            LimparLancamentoContabilizado()
            Dim SqlLancamento As String = CarregarSqlContabilizacao()
            If SqlLancamento <> "" Then
                TbLancamento.ActiveConnection = CnBanco
                TbLancamento.CursorLocation = CursorLocationEnum.adUseClient
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, "Contabilizar", TbLancamento, SqlLancamento)

                ' ContabilizarLancamento works on the recordset's current row, which right after
                ' opening is the first one.
                If TbLancamento.RecordCount > 0 Then ContabilizarLancamento(TbLancamento)
            End If
        Catch ex As Exception
            Trata_Erros(String.Format("ex.Message {0}Natureza do Evento: {1}", vbCrLf, MethodBase.GetCurrentMethod.Name), "", Nothing)
        Finally
            If TbLancamento.State = ObjectStateEnum.adStateOpen Then TbLancamento.Close()
            TbLancamento = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resolves an entity's accounting account: fetches the entity's CPF/CNPJ, then the company's
    ''' plan-of-accounts account with that number and the given X_ATRIBUTO. The 0L argument is the
    ''' fallback passed for a missing row, and callers treat 0 as no account.
    ''' </summary>
    Private Function RetornarContaContabilEntidade(CodigoEmpresa As Integer, CodigoEntidade As Long, TipoEntidade As Integer) As Integer
        Dim NumeroCPFCNPJ As String = retornarValorConsulta(Of String)(String.Format("Select NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = {0}", CodigoEntidade), Nothing, False)
        ' The CPF/CNPJ is quoted as text in the query; the Long result is narrowed by CInt, so an
        ' account code above Integer.MaxValue throws and ends ContabilizarLancamento's loop
        ' through its Catch.
        Return CInt(retornarValorConsulta(Of Long)(String.Format("Select CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_EMPRESA = {0} And NR_CPFCNPJ = '{1}' AND X_ATRIBUTO = {2}", CodigoEmpresa, NumeroCPFCNPJ, TipoEntidade), 0L, False))
    End Function

    ''' <summary>
    ''' Evaluates a rule for the current source: AjustarRegra turns it into a SQL expression, which
    ''' is selected from the origin's base table by its key column. The decimal result comes back as
    ''' text with a dot decimal separator; an empty rule or an origin with no base table yields "0".
    ''' </summary>
    Private Function RetornarValorRegra(Regra As String, TbLancamento As Recordset) As String
        Dim ValorRegra As String = "0"

        If Regra <> "" Then
            ' Most origins key their base table by CD_LANCAMENTO; the cases below override it
            ' where the table uses another key.
            Dim CampoItem As String = "CD_LANCAMENTO"
            Dim SqlFiltro As String = ""
            Dim ValorCampo As String = AjustarRegra(Regra)
            Dim SqlObjeto As String = ""
            Select Case Cd_Origem
                Case NOTAS_VENDA
                    SqlObjeto = "TBL_NOTAS_FATURAMENTO"
                Case LANCAMENTOS_DIARIOS_SAIDAS
                    SqlObjeto = "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"
                Case LANCAMENTOS_DIARIOS_ENTRADAS
                    SqlObjeto = "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS"
                Case TRANSFERENCIAS_ENTRE_CONTASCORRENTES
                    SqlObjeto = "TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS"
                    CampoItem = "CD_TRANSFERENCIA"
                Case NOTAS_COMPRAS
                    SqlObjeto = "TBL_COMPRAS_NOTAFISCAL_ENTRADA"
                    CampoItem = "CD_ENTRADA"
                Case OUTRAS_NOTAS_ENTRADA
                    SqlObjeto = "TBL_NOTAS_EMITIDAS"
                    CampoItem = "CD_NOTA"
                Case OUTRAS_NOTAS_SAIDA
                    SqlObjeto = "TBL_NOTAS_EMITIDAS"
                    CampoItem = "CD_NOTA"
                Case REQUISICAO
                    SqlObjeto = "REQUISICAO"
                    CampoItem = "CD_REQUISICAO"
                Case SAIDAS_BAIXA_CONTAS_APAGAR
                    SqlObjeto = "TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS"
                Case SAIDAS_LANCAMENTOS_CONTAS_APAGAR
                    SqlObjeto = "TBL_FINANCEIRO_TITULOS_APAGAR"
                Case ENTRADAS_BAIXA_CONTAS_ARECEBER
                    SqlObjeto = "TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS"
                Case ENTRADAS_LANCAMENTOS_CONTAS_ARECEBER
                    SqlObjeto = "TBL_FINANCEIRO_TITULOS_ARECEBER"
                Case ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO
                    SqlObjeto = "SEL_CONTABIL_CONTABILIZACAO_MULTIPLA_CONTAS_RECEBER_BAIXAS_NFV"
            End Select

            If SqlObjeto <> "" Then
                If Contains(Cd_Origem.ToString, {SAIDAS_BAIXA_CONTAS_APAGAR, ENTRADAS_BAIXA_CONTAS_ARECEBER, ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO}) Then
                    ' Settlements also pin the parcel: the invoiced-receivable view keys it by
                    ' CD_ITEM_PARCELA, the other two tables by CD_ITEM.
                    SqlFiltro = String.Format("AND {0} = {1} And NR_PARCELA = {2}", IIf(Cd_Origem = ENTRADAS_BAIXA_CONTAS_ARECEBER_FATURAMENTO, "CD_ITEM_PARCELA", "CD_ITEM"), Cd_Item, NroParcela)
                End If

                ' E.g. purchase note 77 with rule "@VL_PRODUTOS+@VL_FRETE_NF": if the products sum
                ' comes back as 1200,5, the query becomes "SELECT 1200.5+VL_FRETENF FROM
                ' TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = 77". Decimal.Zero is the
                ' fallback passed for an empty result.
                ValorRegra = retornarValorConsulta(Of Decimal)(String.Format("SELECT {0} FROM {1} WHERE {2} = {3} {4}", ValorCampo, SqlObjeto, CampoItem, Cd_Lancamento, SqlFiltro), Decimal.Zero, False).ToString.Replace(",", ".")
            End If
        End If

        Return ValorRegra
    End Function

End Class
