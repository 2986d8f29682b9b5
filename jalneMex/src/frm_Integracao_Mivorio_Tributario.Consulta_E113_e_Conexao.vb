' Builds the SQL that gathers complementary values for E113 from three kinds of fiscal documents,
' and wires up the screen's connection field. MontaConsultaComplementaresE113 reads the filial,
' empresa, date, document-number and series boxes of the form. It turns them into one filter
' string, appends that string to each branch of a UNION ALL, and then sums the values per
' document, operation and material. The connection code can be picked through the F5 search dialog
' or typed in. Both paths look up the connection name and call Configura_Conexao only when the
' code is numeric.
Imports System.Text

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns SQL text only and executes nothing. CDate throws if either date box holds text that
    ''' is not a date, so the dates must be filled before this is called.
    ''' </summary>
    Private Function MontaConsultaComplementaresE113() As String

        ' These filters are built once and reused verbatim in all three branches, so every column
        ' they name must exist under the same alias (NOTA, COMPLEMENTARES) in each branch.
        Dim sqlFiltros As New StringBuilder
        ' For SC, complementary rows without a positive material code are dropped before grouping.
        ' Other states keep those rows, and rows whose material is not found get null material
        ' columns from the LEFT JOIN.
        If frm_Principal.st_UF.Text.ToUpper = "SC" Then
            sqlFiltros.Append(" AND COMPLEMENTARES.CD_MATERIAL > 0 ")
        End If

        sqlFiltros.Append(" AND NOTA.CD_STATUS = 2 ")
        ' Val reads the leading number of the text and yields 0 when there is none. An empty
        ' filial box therefore filters on CD_FILIAL = 0 instead of failing; "12" gives 12.
        sqlFiltros.Append(String.Format(" AND NOTA.CD_FILIAL = {0} AND NOTA.CD_EMPRESA = {1} ", Val(txt_Filial.Text), Val(txt_Empresa.Text)))
        ' Both bounds keep their time of day. A date typed without a time becomes midnight
        ' (yyyyMMdd 00:00:00), so on the final day BETWEEN only reaches that first instant when
        ' DT_EMISSAO carries a time.
        sqlFiltros.Append(String.Format(" AND NOTA.DT_EMISSAO BETWEEN '{0}' AND '{1}' ", Format(CDate(txt_DtInicial.Text), "yyyyMMdd HH:mm:ss"), Format(CDate(txt_DtFinal.Text), "yyyyMMdd HH:mm:ss")))


        ' The range is added only when both ends are numeric; if either box is blank, there is no
        ' document-number filter. CDbl parses with the current culture and the invariant ToString
        ' writes a dot, so "1,5" under a comma-decimal culture reaches the SQL as 1.5.
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            sqlFiltros.Append(String.Format(" AND NR_DOCUMENTO >= {0} AND NR_DOCUMENTO <= {1} ", CDbl(txt_NrDocumento_Inicial.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), CDbl(txt_NrDocumento_Final.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)))
        End If


        ' The outer query wraps the union, so the sum and the grouping run over all three sources
        ' together.
        Dim sqlConsultaComplementares As New StringBuilder
        sqlConsultaComplementares.Append(" SELECT COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, SUM(COMPLEMENTARES.VL_COMPLEMENTAR) AS VL_COMPLEMENTAR, ")
        ' Products not integrated by reference stand in the tax system under their codes, as the products' export writes them.
        sqlConsultaComplementares.Append(If(saidaProdutoReferencia, " ISNULL( COMPLEMENTARES.CD_REFERENCIA, '') AS CD_REFERENCIA, ", " ISNULL( CAST(COMPLEMENTARES.CD_MATERIAL AS VARCHAR), '') AS CD_REFERENCIA, "))
        sqlConsultaComplementares.Append(" COMPLEMENTARES.LANCAMENTO, COMPLEMENTARES.DT_EMISSAO, COMPLEMENTARES.CD_PESSOA, COMPLEMENTARES.CD_SINTEGRA, COMPLEMENTARES.SERIE, ")
        sqlConsultaComplementares.Append(" ISNULL( COMPLEMENTARES.SUBSERIE,  '') AS SUBSERIE, COMPLEMENTARES.NR_DOCUMENTO, ISNULL( COMPLEMENTARES.NR_CHAVE_NFE, '') AS NR_CHAVE_NFE, ")
        sqlConsultaComplementares.Append(" COMPLEMENTARES.NR_SEQUENCIAL_PESSOA, COMPLEMENTARES.NR_CPFCNPJ_PESSOA, COMPLEMENTARES.DS_UF_PESSOA, COMPLEMENTARES.CD_PAIS_BACEN_PESSOA ")
        ' Every branch must return the same columns in the same order for UNION ALL. That is why
        ' the billing and issued-note branches select NULL AS SUBSERIE; only entry notes have a
        ' subseries column.
        sqlConsultaComplementares.Append(" FROM ( ")

        '' Buscando Complementares De NOTAS_FATURAMENTO
        sqlConsultaComplementares.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, MATERIAL.CD_MATERIAL, MATERIAL.CD_REFERENCIA, COMPLEMENTARES.VL_COMPLEMENTAR,  ")
        sqlConsultaComplementares.Append(" NOTA.CD_LANCAMENTO AS LANCAMENTO, NOTA.DT_EMISSAO, NOTA.CD_CLIENTE AS CD_PESSOA, NOTA.CD_SINTEGRA, NOTA.CD_SERIE_NF AS SERIE, NULL AS SUBSERIE, NOTA.NR_DOCUMENTO, NOTA.NR_CHAVE_NFE, ")
        sqlConsultaComplementares.Append(" ISNULL(PESSOA.NR_SEQUENCIAL, 0) AS NR_SEQUENCIAL_PESSOA, PESSOA.NR_CPFCNPJ AS NR_CPFCNPJ_PESSOA, ENDERECOCIDADE.DS_UF AS DS_UF_PESSOA, ENDERECOPAIS.CD_PAIS_BACEN AS CD_PAIS_BACEN_PESSOA ")
        sqlConsultaComplementares.Append(" FROM TBL_NOTAS_FATURAMENTO_COMPLEMENTARES AS COMPLEMENTARES ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_NOTAS_FATURAMENTO NOTA ON NOTA.CD_LANCAMENTO = COMPLEMENTARES.CD_LANCAMENTO ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        ' The LEFT JOIN keeps complementary rows whose material is missing from TBL_MATERIAIS.
        ' Their CD_MATERIAL and CD_REFERENCIA are null, and the outer ISNULL turns the exported
        ' reference into an empty string.
        sqlConsultaComplementares.Append(" LEFT JOIN TBL_MATERIAIS MATERIAL ON MATERIAL.CD_MATERIAL = COMPLEMENTARES.CD_MATERIAL ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENTIDADES PESSOA ON NOTA.CD_CLIENTE = PESSOA.CD_ENTIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_CIDADES ENDERECOCIDADE ON PESSOA.CD_CIDADE = ENDERECOCIDADE.CD_CIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_ESTADOS ENDERECOESTADO ON ENDERECOCIDADE.CD_ESTADO = ENDERECOESTADO.CD_ESTADO  ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_PAIS ENDERECOPAIS ON ENDERECOESTADO.CD_PAIS = ENDERECOPAIS.CD_PAIS ")
        ' NOTA.CD_LANCAMENTO > 0 gives the WHERE a first condition, so each shared filter can
        ' start with AND.
        sqlConsultaComplementares.Append(String.Format(" WHERE NOTA.CD_LANCAMENTO > 0 {0} ", sqlFiltros.ToString))

        ' Once IsNumeric accepts the series text, it is inserted as typed. This filter is applied
        ' in the billing and issued-note branches only; entry notes keep their series in DS_SERIE.
        If IsNumeric(txt_SerieNF.Text) Then
            sqlConsultaComplementares.Append(String.Format(" AND NOTA.CD_SERIE_NF = {0} ", txt_SerieNF.Text))
        End If


        ' UNION ALL keeps duplicate rows, so equal values from different sources are summed rather
        ' than collapsed.
        sqlConsultaComplementares.Append(" UNION ALL ")

        '' Buscando Complementares De NOTAS_EMITIDAS
        sqlConsultaComplementares.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, MATERIAL.CD_MATERIAL, MATERIAL.CD_REFERENCIA, COMPLEMENTARES.VL_COMPLEMENTAR, ")
        sqlConsultaComplementares.Append(" NOTA.CD_NOTA AS LANCAMENTO, NOTA.DT_EMISSAO, NOTA.CD_ENTIDADE AS CD_PESSOA, NOTA.CD_SINTEGRA, NOTA.CD_SERIE_NF AS SERIE, NULL AS SUBSERIE, NOTA.NR_DOCUMENTO, NOTA.NR_CHAVE_NFE, ")
        sqlConsultaComplementares.Append(" ISNULL(PESSOA.NR_SEQUENCIAL, 0) AS NR_SEQUENCIAL_PESSOA, PESSOA.NR_CPFCNPJ AS NR_CPFCNPJ_PESSOA, ENDERECOCIDADE.DS_UF AS DS_UF_PESSOA, ENDERECOPAIS.CD_PAIS_BACEN AS CD_PAIS_BACEN_PESSOA ")
        sqlConsultaComplementares.Append(" FROM TBL_NOTAS_EMITIDAS_COMPLEMENTARES AS COMPLEMENTARES ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_NOTAS_EMITIDAS NOTA ON NOTA.CD_NOTA = COMPLEMENTARES.CD_NOTA ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        sqlConsultaComplementares.Append(" LEFT JOIN TBL_MATERIAIS MATERIAL ON MATERIAL.CD_MATERIAL = COMPLEMENTARES.CD_MATERIAL ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENTIDADES PESSOA ON NOTA.CD_ENTIDADE = PESSOA.CD_ENTIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_CIDADES ENDERECOCIDADE ON PESSOA.CD_CIDADE = ENDERECOCIDADE.CD_CIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_ESTADOS ENDERECOESTADO ON ENDERECOCIDADE.CD_ESTADO = ENDERECOESTADO.CD_ESTADO  ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_PAIS ENDERECOPAIS ON ENDERECOESTADO.CD_PAIS = ENDERECOPAIS.CD_PAIS ")
        sqlConsultaComplementares.Append(String.Format(" WHERE NOTA.CD_NOTA > 0 {0} ", sqlFiltros.ToString))

        If IsNumeric(txt_SerieNF.Text) Then
            sqlConsultaComplementares.Append(String.Format(" AND NOTA.CD_SERIE_NF = {0} ", txt_SerieNF.Text))
        End If

        sqlConsultaComplementares.Append(" UNION ALL ")

        '' Buscando Complementares De NOTAS_ENTRADA
        sqlConsultaComplementares.Append(" SELECT FILIAL.CD_EMPRESA_MIVORIO, FILIAL.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, MATERIAL.CD_MATERIAL, MATERIAL.CD_REFERENCIA, COMPLEMENTARES.VL_COMPLEMENTAR,  ")
        sqlConsultaComplementares.Append(" NOTA.CD_ENTRADA AS LANCAMENTO, NOTA.DT_EMISSAO, NOTA.CD_FORNECEDOR AS CD_PESSOA, NOTA.CD_SINTEGRA, NOTA.DS_SERIE AS SERIE, NOTA.DS_SUBSERIE AS SUBSERIE, NOTA.NR_DOCUMENTO, NOTA.NR_CHAVE_NFE, ")
        sqlConsultaComplementares.Append(" ISNULL(PESSOA.NR_SEQUENCIAL, 0) AS NR_SEQUENCIAL_PESSOA, PESSOA.NR_CPFCNPJ AS NR_CPFCNPJ_PESSOA, ENDERECOCIDADE.DS_UF AS DS_UF_PESSOA, ENDERECOPAIS.CD_PAIS_BACEN AS CD_PAIS_BACEN_PESSOA ")
        sqlConsultaComplementares.Append(" FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES AS COMPLEMENTARES ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_COMPRAS_NOTAFISCAL_ENTRADA NOTA ON NOTA.CD_ENTRADA = COMPLEMENTARES.CD_ENTRADA ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_EMPRESAS_FILIAIS FILIAL ON NOTA.CD_FILIAL = FILIAL.CD_FILIAL ")
        sqlConsultaComplementares.Append(" LEFT JOIN TBL_MATERIAIS MATERIAL ON MATERIAL.CD_MATERIAL = COMPLEMENTARES.CD_MATERIAL ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENTIDADES PESSOA ON NOTA.CD_FORNECEDOR = PESSOA.CD_ENTIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_CIDADES ENDERECOCIDADE ON PESSOA.CD_CIDADE = ENDERECOCIDADE.CD_CIDADE ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_ESTADOS ENDERECOESTADO ON ENDERECOCIDADE.CD_ESTADO = ENDERECOESTADO.CD_ESTADO  ")
        sqlConsultaComplementares.Append(" INNER JOIN TBL_ENDERECO_PAIS ENDERECOPAIS ON ENDERECOESTADO.CD_PAIS = ENDERECOPAIS.CD_PAIS ")
        ' The entry-note branch takes the shared filters but no series filter.
        sqlConsultaComplementares.Append(String.Format(" WHERE NOTA.CD_ENTRADA > 0 {0} ", sqlFiltros.ToString))
        sqlConsultaComplementares.Append(" ) AS COMPLEMENTARES ")
        ' Grouping by both CD_MATERIAL and CD_REFERENCIA gives one row per material, document and
        ' operation, even when the exported column is the reference. For example, complementary
        ' rows of 10 and 5 for the same material, operation and document come out as one row with
        ' VL_COMPLEMENTAR 15.
        sqlConsultaComplementares.Append(" GROUP BY COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, COMPLEMENTARES.CD_MATERIAL, COMPLEMENTARES.CD_REFERENCIA, ")
        sqlConsultaComplementares.Append(" COMPLEMENTARES.LANCAMENTO, COMPLEMENTARES.DT_EMISSAO, COMPLEMENTARES.CD_PESSOA, COMPLEMENTARES.CD_SINTEGRA, ")
        sqlConsultaComplementares.Append(" COMPLEMENTARES.SERIE, COMPLEMENTARES.SUBSERIE, COMPLEMENTARES.NR_DOCUMENTO, COMPLEMENTARES.NR_CHAVE_NFE, ")
        sqlConsultaComplementares.Append(" COMPLEMENTARES.NR_SEQUENCIAL_PESSOA, COMPLEMENTARES.NR_CPFCNPJ_PESSOA, COMPLEMENTARES.DS_UF_PESSOA, COMPLEMENTARES.CD_PAIS_BACEN_PESSOA ")
        ' Rows come sorted by company, branch, operation, document and material, so whoever reads
        ' them can walk them in that order.
        sqlConsultaComplementares.Append(" ORDER BY COMPLEMENTARES.CD_EMPRESA_MIVORIO, COMPLEMENTARES.CD_FILIAL_MIVORIO, COMPLEMENTARES.CD_OPERACAO, COMPLEMENTARES.LANCAMENTO, COMPLEMENTARES.CD_MATERIAL ")

        Return sqlConsultaComplementares.ToString

    End Function

    ''' <summary>
    ''' Opens the shared search dialog over the tax-integration connection table. Once a code is
    ''' picked, it fills the field, shows the connection name and applies the connection.
    ''' </summary>
    Private Sub btnConexao_Click(sender As Object, e As EventArgs) Handles btnConexao.Click
        Dim param As New ParametrosPesquisa

        param.tituloFormulario = "Pesquisa de Conexões"
        param.AdicionarColunaGrid("Código", "CD_CONEXAO", False, 160, True, False, DataGridViewContentAlignment.NotSet)
        param.AdicionarColunaGrid("Nome", "DS_CONEXAO", True, 400, True, True, DataGridViewContentAlignment.NotSet)
        param.AdicionarColunaGrid("Servidor", "DS_SERVIDOR", False, 300, True, False, DataGridViewContentAlignment.NotSet)
        param.tabelaPesquisa = "TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO"
        param.sqlPesquisa = "SELECT * from TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO"

        Dim f As New frmPesquisaPadraoPraticagem(param)
        ' frm_Nome and Codigo_Pesquisado are shared with the search form. Codigo_Pesquisado is
        ' zeroed before the dialog opens, so a code left over from an earlier search is not taken
        ' as the new pick.
        frm_Nome = Me.Name
        Codigo_Pesquisado = 0
        f.ShowDialog()

        ' A value still at 0 after the modal dialog closes means no connection was chosen, and the
        ' field keeps its previous content.
        If Codigo_Pesquisado > 0 Then
            txtConexao.Text = Codigo_Pesquisado
            BuscaNomePesquisaSecundaria(txtConexao.Text, "TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO", lblConexaoBanco, txtConexao, "DS_CONEXAO", "CD_CONEXAO", "", True)
            ' The code is checked again after BuscaNomePesquisaSecundaria, which receives the text
            ' box itself, so Configura_Conexao gets only numeric text.
            If IsNumeric(txtConexao.Text) Then
                Configura_Conexao(txtConexao.Text)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the same lookup as the search path whenever focus leaves the field, so a typed code
    ''' also configures the connection. e.Cancel is never set, so focus is always free to move on.
    ''' </summary>
    Private Sub txtConexao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtConexao.Validating
        BuscaNomePesquisaSecundaria(txtConexao.Text, "TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO", lblConexaoBanco, txtConexao, "DS_CONEXAO", "CD_CONEXAO", "", True)
        If IsNumeric(txtConexao.Text) Then
            Configura_Conexao(txtConexao.Text)
        End If
    End Sub

    ''' <summary>
    ''' F5 in the field opens the same search as the button.
    ''' </summary>
    Private Sub txtConexao_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtConexao.KeyDown
        If e.KeyCode = Keys.F5 Then
            btnConexao.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Simulates the key whose name Busca_Descricao_Tecla returns for Cd_InfoTab. The braces make
    ''' SendKeys read the text as a key name rather than as literal characters.
    ''' </summary>
    Private Sub btnInformacao_Click(sender As Object, e As EventArgs) Handles btnInformacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch Ex As Exception
            ' Errors from the lookup or from SendKeys are passed to Trata_Erros with the method's
            ' name appended, so the screen stays open.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
