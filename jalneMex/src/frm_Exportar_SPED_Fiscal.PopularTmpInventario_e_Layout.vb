' Stages inventory data for the fiscal export and supplies settings the export reads.
' PopularTmpInventario and PopularTmpInventarioK200 each delete the current user's staging rows
' and then refill them from the stock view, so a rerun replaces rows instead of adding to them.
' Rows are keyed by Codigo_Usuario, which keeps each user's staging apart. PopularTmpInventario
' builds literal SQL from the form's text boxes, while the K200 routine binds its values as
' parameters through the repository. Smaller helpers read per-company C177 flags, map years to
' layout combo entries and codes, and look up material and nature codes for the FCP calculation.
Imports ADODB
Imports Mivorio.Empresarial.BD.Repositorio
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.IntegracaoTributario.Enums
Imports Mivorio.Empresarial.IntegracaoTributario.Repositorio.EFD.Libraries
Imports Mivorio.Empresarial.Negocios.Fcp
Imports Mivorio.Empresarial.Negocios.Fcp.Dtos
Imports Mivorio.Empresarial.Negocios.Fcp.Enum
Imports Mivorio.Empresarial.Negocios.Sped
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Customizados
Imports Mivorio.Empresarial.Repositorio.NFe
Imports Mivorio.Empresarial.Repositorio.Sped
Imports Mivorio.Empresarial.Repositorio.Sped.Libraries
Imports Mivorio.Empresarial.Repositorio.Sped.Queries
Imports Mivorio.Empresarial.Repositorio.Sped.Queries.Blocos.L
Imports Mivorio.Empresarial.Repositorio.Sped.Queries.Sicca
Imports Mivorio.GeradorArquivoTexto
Imports Mivorio.GeradorArquivoTexto.Configuracao
Imports Mivorioes

Partial Public Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills TMP_INVENTARIO from the company and branch typed on the form, as of the date in
    ''' txt_DtInventario. X_Utiliza_Custo_Medio_Matriz_Inventario chooses which branch's kardex
    ''' supplies the dated average cost. cmb_Gerar_Inventario_Estoque_Terceiros decides whether
    ''' third-party stock rows are appended afterwards. CLng on txt_Filial and txt_Empresa throws if
    ''' either box is not numeric, and by then this user's rows have already been deleted.
    ''' </summary>
    Private Sub PopularTmpInventario()

        ' This check runs before the delete, so an invalid date leaves this user's previous
        ' TMP_INVENTARIO rows in place instead of emptying the table.
        If IsDate(txt_DtInventario.Text) = False Then Exit Sub

        st_Status.Text = "Aguarde... Limpando Inventário Estoque Inicial."
        ' DoEvents lets the status label repaint before the blocking database calls that follow
        ' freeze the form.
        System.Windows.Forms.Application.DoEvents()

        ' The delete is limited to this user's rows, so other users' staged inventories survive.
        ' Without it, each run would stack a second copy of every material.
        CnBanco.Execute(("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")"))

        ' On this path the dated average cost comes from the branch being exported. The other path
        ' prefers the head office's cost and falls back to the branch's own cost.
        If X_Utiliza_Custo_Medio_Matriz_Inventario = False Then

            ' Each material row from the stock view gets two correlated subqueries. Each one takes
            ' the kardex entry with the highest CD_CONTADOR dated on or before the inventory date,
            ' and ISNULL turns "no entry" into 0. For example, with counters 10 (balance 5) and 12
            ' (balance 8), where 12 falls after the date, NR_ESTOQUE_POSICAO gets 5.
            ' NR_ESTOQUE_ATUAL and VL_CUSTO_MEDIO keep the view's current values. The date is
            ' written as yyyy-MM-dd and converted on the server with style 102.
            CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         " & _
                                                        "CD_EMPRESA, " & _
                                                        "CD_MATERIAL, " & _
                                                        "CD_FILIAL, " & _
                                                        "CD_MARCA, " & _
                                                        "DS_MARCA, " & _
                                                        "DS_MATERIAL, " & _
                                                        "DS_UNIDADE, " & _
                                                        "DS_EMPRESA, " & _
                                                        "CD_GRUPO, " & _
                                                        "DS_GRUPO, " & _
                                                        "CD_SUBGRUPO, " & _
                                                        "DS_SUBGRUPO, " & _
                                                        "NR_CNPJ_EMPRESA, " & _
                                                        "NR_IE_EMPRESA, " & _
                                                        "DS_FILIAL, " & _
                                                        "NR_CNPJ_FILIAL, " & _
                                                        "NR_IE_FILIAL, " & _
                                                        "CD_ENTIDADE_PROPRIEDADE, " & _
                                                        "NR_ESTOQUE_ATUAL, " & _
                                                        "      VL_CUSTO_MEDIO, " & _
                                                        "NR_ESTOQUE_POSICAO, " & _
                                                        "VL_CUSTO_MEDIO_POSICAO)" & _
                                        "SELECT                      " & Codigo_Usuario & ", " & _
                                                        "CD_EMPRESA, " & _
                                                        "CD_MATERIAL, " & _
                                                        "CD_FILIAL, " & _
                                                        "CD_MARCA, " & _
                                                        "DS_MARCA, " & _
                                                        "DS_MATERIAL, " & _
                                                        "DS_UNIDADE, " & _
                                                        "DS_EMPRESA, " & _
                                                        "CD_GRUPO, " & _
                                                        "DS_GRUPO, " & _
                                                        "CD_SUBGRUPO, " & _
                                                        "DS_SUBGRUPO, " & _
                                                        "NR_CNPJ_EMPRESA, " & _
                                                        "NR_IE_EMPRESA, " & _
                                                        "DS_FILIAL, " & _
                                                        "NR_CNPJ_FILIAL, " & _
                                                        "NR_IE_FILIAL, " & _
                                                        "CD_ENTIDADE_PROPRIEDADE, " & _
                                                        "NR_ESTOQUE_DISPONIVEL, " & _
                                                        " VL_CUSTO_MEDIO, " & _
                                                        "ISNULL((SELECT TOP 1 NR_SALDO " & _
                                                                "      FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " & _
                                                                "  WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                "ORDER BY CD_CONTADOR DESC),0), " & _
                                                        "ISNULL((SELECT TOP 1 VL_CUSTO_MEDIO " & _
                                                                "FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " & _
                                                                "    WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                "ORDER BY CD_CONTADOR DESC),0)" & _
                                        "FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL " & _
"WHERE (CD_FILIAL = " & CLng(txt_Filial.Text) & " AND CD_EMPRESA = " & CLng(txt_Empresa.Text) & " AND CD_MATERIAL > 0)")

        Else

            ' The filter picks the company's branch whose NR_CPFCNPJ contains "/0001", which the
            ' query below uses as the head office. Its code is concatenated into the SQL as a bare
            ' number.
            Dim X_Codigo_Filial As String = Busca_Campo_Tabela(Me.Name, "CD_FILIAL", "dbo.SEL_EMPRESAS_FILIAIS", "NR_CPFCNPJ LIKE '%/0001%' AND CD_EMPRESA = " & CLng(txt_Empresa.Text), "")
            ' Trim also treats a result made only of spaces as missing. The literal NULL keeps the
            ' concatenated CASE expression valid SQL, so the statement still runs.
            If Trim(X_Codigo_Filial) = "" Then X_Codigo_Filial = "NULL"

            ' The head office's average cost as of the inventory date is used when it has one.
            ' When the head office has no cost entry, or its latest cost is zero, the branch's own
            ' cost is used instead. Stock quantities always come from this branch. X_Codigo_Filial
            ' is concatenated unquoted into the SQL, so it holds a numeric branch code, or NULL
            ' when no head office is found, which matches no cost entry.
            CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         " & _
                                                                    "CD_EMPRESA, " & _
                                                                    "CD_MATERIAL, " & _
                                                                    "CD_FILIAL, " & _
                                                                    "CD_MARCA, " & _
                                                                    "DS_MARCA, " & _
                                                                    "DS_MATERIAL, " & _
                                                                    "DS_UNIDADE, " & _
                                                                    "DS_EMPRESA, " & _
                                                                    "CD_GRUPO, " & _
                                                                    "DS_GRUPO, " & _
                                                                    "CD_SUBGRUPO, " & _
                                                                    "DS_SUBGRUPO, " & _
                                                                    "NR_CNPJ_EMPRESA, " & _
                                                                    "NR_IE_EMPRESA, " & _
                                                                    "DS_FILIAL, " & _
                                                                    "NR_CNPJ_FILIAL, " & _
                                                                    "NR_IE_FILIAL, " & _
                                                                    "CD_ENTIDADE_PROPRIEDADE, " & _
                                                                    "NR_ESTOQUE_ATUAL, " & _
                                                                    "      VL_CUSTO_MEDIO, " & _
                                                                    "NR_ESTOQUE_POSICAO, " & _
                                                                    "VL_CUSTO_MEDIO_POSICAO)" & _
                                                    "SELECT                      " & Codigo_Usuario & ", " & _
                                                                    "CD_EMPRESA, " & _
                                                                    "CD_MATERIAL, " & _
                                                                    "CD_FILIAL, " & _
                                                                    "CD_MARCA, " & _
                                                                    "DS_MARCA, " & _
                                                                    "DS_MATERIAL, " & _
                                                                    "DS_UNIDADE, " & _
                                                                    "DS_EMPRESA, " & _
                                                                    "CD_GRUPO, " & _
                                                                    "DS_GRUPO, " & _
                                                                    "CD_SUBGRUPO, " & _
                                                                    "DS_SUBGRUPO, " & _
                                                                    "NR_CNPJ_EMPRESA, " & _
                                                                    "NR_IE_EMPRESA, " & _
                                                                    "DS_FILIAL, " & _
                                                                    "NR_CNPJ_FILIAL, " & _
                                                                    "NR_IE_FILIAL, " & _
                                                                    "CD_ENTIDADE_PROPRIEDADE, " & _
                                                                    "NR_ESTOQUE_DISPONIVEL, " & _
                                                                    " VL_CUSTO_MEDIO, " & _
                                                                    " ISNULL((SELECT TOP 1 NR_SALDO " & _
                                                                            "      FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " & _
                                                                            "  WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                            "ORDER BY CD_CONTADOR DESC),0), " & _
                                                                    " CASE WHEN ISNULL((" & _
                                                                            " SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " & _
                                                                            "     WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & X_Codigo_Filial & ") AND " & _
                                                                           "   (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                            "ORDER BY CD_CONTADOR DESC),0) = 0 " & _
                                                                       "  THEN " & _
                                                                       " ISNULL((" & _
                                                                            " SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " & _
                                                                            "      WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND " & _
                                                                           " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                            "ORDER BY CD_CONTADOR DESC),0) " & _
                                                                      " ELSE " & _
                                                                         " ISNULL((" & _
                                                                            " SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO " & _
                                                                            "     WHERE (CD_EMPRESA	= SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) AND (CD_FILIAL = " & X_Codigo_Filial & ") AND " & _
                                                                           " (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102)) AND (CD_CONTADOR > 0) " & _
                                                                            "ORDER BY CD_CONTADOR DESC),0) " & _
                                                                      " END " & _
                                                    " FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL WHERE (CD_FILIAL = " & CLng(txt_Filial.Text) & " AND CD_EMPRESA = " & CLng(txt_Empresa.Text) & " AND CD_MATERIAL > 0)")
        End If

        ' Only index 1 appends third-party stock. These rows fill the entry and exit quantity and
        ' the unit and total value columns. The stock and cost columns are not listed, so they
        ' take the table's defaults.
        If cmb_Gerar_Inventario_Estoque_Terceiros.SelectedIndex = 1 Then

            ' The view's rows are copied one for one, with no grouping, so a material can appear
            ' in several rows. Only entries dated on or before the inventory date are included,
            ' and they come from the same branch and company as the own-stock rows.
            CnBanco.Execute("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         " & _
                                                        "CD_EMPRESA, " & _
                                                        "CD_MATERIAL, " & _
                                                        "CD_FILIAL, " & _
                                                        "CD_MARCA, " & _
                                                        "DS_MARCA, " & _
                                                        "DS_MATERIAL, " & _
                                                        "DS_UNIDADE, " & _
                                                        "DS_EMPRESA, " & _
                                                        "CD_GRUPO, " & _
                                                        "DS_GRUPO, " & _
                                                        "CD_SUBGRUPO, " & _
                                                        "DS_SUBGRUPO, " & _
                                                        "NR_CNPJ_EMPRESA, " & _
                                                        "NR_IE_EMPRESA, " & _
                                                        "DS_FILIAL, " & _
                                                        "NR_CNPJ_FILIAL, " & _
                                                        "NR_IE_FILIAL, " & _
                                                        "CD_ENTIDADE_PROPRIEDADE, " & _
                                                        "NR_QUANTIDADE_ENTRADA, " & _
                                                         " NR_QUANTIDADE_SAIDA, " & _
                                                        "VL_UNITARIO, " & _
                                                        "VL_TOTAL)" & _
                                        "SELECT                      " & Codigo_Usuario & ", " & _
                                                        "CD_EMPRESA, " & _
                                                        "CD_MATERIAL, " & _
                                                        "CD_FILIAL, " & _
                                                        "CD_MARCA, " & _
                                                        "DS_MARCA, " & _
                                                        "DS_MATERIAL, " & _
                                                        "DS_UNIDADE, " & _
                                                        "DS_EMPRESA, " & _
                                                        "CD_GRUPO, " & _
                                                        "DS_GRUPO, " & _
                                                        "CD_SUBGRUPO, " & _
                                                        "DS_SUBGRUPO, " & _
                                                        "NR_CNPJ_EMPRESA, " & _
                                                        "NR_IE_EMPRESA, " & _
                                                        "DS_FILIAL, " & _
                                                        "NR_CNPJ_FILIAL, " & _
                                                        "NR_IE_FILIAL, " & _
                                                        "CD_ENTIDADE_PROPRIEDADE, " & _
                                                        "NR_QUANTIDADE_ENTRADA, " & _
                                                        " NR_QUANTIDADE_SAIDA, " & _
                                                        "VL_UNITARIO, " & _
                                                        "VL_TOTAL " & _
                     "FROM DBO.SEL_MATERIAIS_APURACAO_INVENTARIO_TERCEIROS WHERE (CD_FILIAL = " & CLng(txt_Filial.Text) & ") AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ") AND (CD_MATERIAL > 0) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInventario.Text), "yyyy-MM-dd") & "', 102))")

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds this user's rows in TMP_INVENTARIO_K200, the stock that block K's K200 and block
    ''' 0's items of block K read, with each material's kardex balance at the period end, as the
    ''' tax integration's "Estoque Escriturado" stages them for the same branch and date.
    ''' </summary>
    Private Sub PopularTmpInventarioK200(ByVal parametros As ParametroPesquisa)
        ' Unlike PopularTmpInventario, this routine passes values as "?" placeholders. The
        ' repository binds them in the order they are listed, so the delete needs one value and
        ' the insert needs five.
        Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
        ' Clearing only this user's rows before the insert keeps reruns from duplicating materials
        ' and leaves other users' rows alone.
        repositorio.ExecutarComando("DELETE FROM DBO.TMP_INVENTARIO_K200 WHERE CD_USUARIO = ?", Codigo_Usuario)
        ' The arguments bind in order: user, subquery date, branch, company, and the DT_MOVKARDEX
        ' date. DataFinal.Date drops the time part, so both comparisons use midnight of the final
        ' day. Compared with TMP_INVENTARIO, this insert also excludes materials with CD_TIPO_ITEM
        ' above 6 (a type-7 item is skipped) and those whose DT_MOVKARDEX falls after the final
        ' date. It has no dated cost column; the dated balance uses the same latest-CD_CONTADOR
        ' rule and defaults to 0.
        repositorio.ExecutarComando("INSERT INTO DBO.TMP_INVENTARIO_K200 (CD_USUARIO, CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, " &
                                    "NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL, VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO) " &
                                    "SELECT ?, CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, " &
                                    "NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_DISPONIVEL, VL_CUSTO_MEDIO, " &
                                    "ISNULL((SELECT TOP 1 NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_EMPRESA) " &
                                    "AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE_SPEDFISCAL.CD_MATERIAL) " &
                                    "AND (DT_LANCAMENTO <= ?) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0) " &
                                    "FROM DBO.SEL_MATERIAIS_ESTOQUE_SPEDFISCAL WHERE CD_FILIAL = ? AND CD_EMPRESA = ? AND CD_MATERIAL > 0 AND CD_TIPO_ITEM <= 6 AND DT_MOVKARDEX <= ?",
                                    Codigo_Usuario, parametros.DataFinal.Date, parametros.CodigoFilial, parametros.CodigoEmpresa, parametros.DataFinal.Date)
    End Sub

#Region " SPED Fiscal Bloco C177 "

    ''' <summary>
    ''' Reads the model 55 C177 flag from the SPED configuration of the global Codigo_Empresa and
    ''' Codigo_Filial, not from the form's text boxes. The configuration is fetched again on every
    ''' call.
    ''' </summary>
    Private Function GerarC177() As Boolean

        Return _empresaSpedRepositorio.ObterConfiguracaoEmpresaSped(Codigo_Empresa, Codigo_Filial).GerarRegistroC177Modelo55

    End Function

    ''' <summary>
    ''' Same lookup as GerarC177, returning the model 65 flag instead.
    ''' </summary>
    Private Function GerarC17765() As Boolean

        Return _empresaSpedRepositorio.ObterConfiguracaoEmpresaSped(Codigo_Empresa, Codigo_Filial).GerarRegistroC177Modelo65

    End Function

#End Region

#Region " SPED Fiscal Bloco H. Inventário Físico "

#End Region

#Region " Validar Versão Layout "

    ''' <summary>
    ''' Selects the layout combo entry for a year. ano is a String matched against numeric cases, so
    ''' "2023" selects index 3. The indexes assume the combo lists years in ascending order starting
    ''' at 2020. Any year outside 2020 to 2025, 2026 included, leaves the current selection
    ''' unchanged.
    ''' </summary>
    Private Sub ValidarVersaoLayout(ByVal ano As String)
        Select Case ano
            Case 2020
                cmb_Versao_Layout.SelectedIndex = 0
            Case 2021
                cmb_Versao_Layout.SelectedIndex = 1
            Case 2022
                cmb_Versao_Layout.SelectedIndex = 2
            Case 2023
                cmb_Versao_Layout.SelectedIndex = 3
            Case 2024
                cmb_Versao_Layout.SelectedIndex = 4
            Case 2025
                cmb_Versao_Layout.SelectedIndex = 5
        End Select

    End Sub

#End Region

#Region " Código da verão do Layout "

    ''' <summary>
    ''' The layout code comes from the combo's displayed text, not its index, so whatever year is
    ''' shown decides the code. For example, "2019" returns "013". Text matching no case, including
    ''' an empty combo, returns "0".
    ''' </summary>
    Private Function ObterVersaoLayout() As String
        Select Case cmb_Versao_Layout.Text
            Case "2008"
                Return "001"
            Case "2009"
                Return "002"
            Case "2010"
                Return "003"
            Case "2011"
                Return "004"
            Case "2012"
                ' Only the 2012 entry depends on txt_DtFinal, and CDate throws if that box is not
                ' a date. A final date in July through December returns "006"; a March date falls
                ' through to "005".
                If Month(CDate(txt_DtFinal.Text)) >= 7 Then Return "006"
                Return "005"
            Case "2013"
                Return "007"
            Case "2014"
                Return "008"
            Case "2015"
                Return "009"
            Case "2016"
                Return "010"
            Case "2017"
                Return "011"
            Case "2018"
                Return "012"
            Case "2019"
                Return "013"
            Case "2020"
                Return "014"
            Case "2021"
                Return "015"
            Case "2022"
                Return "016"
            Case "2023"
                Return "017"
            Case "2024"
                Return "018"
            Case "2025"
                Return "019"
            Case "2026"
                Return "020"
            Case Else
                Return "0"
        End Select
    End Function

#End Region

    ''' <summary>
    ''' The table and identifier column names are formatted straight into the query, so the caller
    ''' chooses which launch item table to read. The query aliases CD_MATERIAL and CD_CME to the
    ''' property names read on the next line.
    ''' </summary>
    Private Function CalcularValoresFcp(tabela As String, campoIdentificador As String, codigoLancamento As Integer, codigoItem As Integer, origemLancamento As OrigemLancamento) As CalcularFcpRetornoDto

        Dim dados = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Object)(String.Format("SELECT CD_MATERIAL AS CodigoMaterial, CD_CME AS CodigoNatureza FROM {0} WHERE {1} = {2} AND CD_ITEM = {3}", tabela, campoIdentificador, codigoLancamento, codigoItem))

        ' The ?. operator passes Nothing for both codes when the lookup returns Nothing. The
        ' properties are late-bound on an Object result, and the branch is the global
        ' Codigo_Filial.
        Return _fcpServico.CalcularFcp(codigoLancamento, codigoItem, dados?.CodigoMaterial, dados?.CodigoNatureza, Codigo_Filial, origemLancamento)

    End Function

End Class
