' Writes 0190 lines (a unit abbreviation and its description) into the shared TextSped buffer in
' up to three passes: units found on document items, conversion units not yet written, and, when
' an inventory date is set, inventory units not yet written. Each pass builds a SQL string from
' the filter fields, opens it into the reused TbExportarUnidades recordset, and walks it while
' updating the progress bar and TotalLinhasRegistro0190. A quoted list of the abbreviations
' already written is carried from pass to pass and placed in a NOT IN clause, so later passes skip
' those abbreviations. TbConfiguracoes and the filter fields must be set before GerarRegistros0190
' runs.
Imports ADODB
Imports jalneMex.C_Fiscal
Imports Mivorio.Empresarial.Entities

Partial Public Class GeracaoBloco0

    Private ProgressBar As ToolStripProgressBar
    Private StatusBar As ToolStripStatusLabel
    ''' <summary>
    ''' Recordset reused by all three passes; it is closed and reopened with a new query between
    ''' passes, so only one result set is live at a time.
    ''' </summary>
    Private TbExportarUnidades As Recordset
    ''' <summary>
    ''' Read for its current row's X_BLOCO_K and X_C170_MODELO_55 flags, so it must already be open
    ''' and positioned on a record when GerarRegistros0190 is called.
    ''' </summary>
    Private TbConfiguracoes As Recordset
    ''' <summary>
    ''' SQL condition text that String.Format places verbatim inside WHERE (...) for the note and
    ''' block K views; FiltroPDV does the same for the PDV item views, and FiltroK for the K_REG0200
    ''' view.
    ''' </summary>
    Private Filtro As Object
    Private FiltroPDV As Object
    Private FiltroK As Object

#Region " GERA REGISTRO 0190 "

    ''' <summary>
    ''' Each pass emits one line per row it reads, so TotalLinhasRegistro0190 grows by exactly the
    ''' number of lines appended to TextSped. FiltroUnidades is local, so abbreviations are only
    ''' deduplicated within a single call.
    ''' </summary>
    Private Sub GerarRegistros0190()

        TbExportarUnidades.ActiveConnection = CnBanco
        ' A client-side cursor makes RecordCount report the real row count; it sizes the progress
        ' bar and the line total.
        TbExportarUnidades.CursorLocation = CursorLocationEnum.adUseClient

        Dim TextoSQL As New Text.StringBuilder()
        Dim FiltroUnidades As String = ""
        Dim Registro0190 As Boolean = False

        StatusBar.Text = "Aguarde... Pesquisando Dados das Unidades."
        Application.DoEvents()

        ' The outer query groups by abbreviation, so each abbreviation yields one description. For
        ' 'UN', 'UNIDADE' wins if any source row has it. Otherwise the alphabetically smallest
        ' description is taken, e.g. rows ('KG','KILO') and ('KG','QUILOGRAMA') give 'KILO'.
        TextoSQL.AppendLine("SELECT DS_UNIDADE_ABREVIATURA, ")
        TextoSQL.AppendLine("CASE WHEN DS_UNIDADE_ABREVIATURA = 'UN' AND MAX(CASE WHEN DS_UNIDADE = 'UNIDADE' THEN 1 ELSE 0 END) = 1 THEN 'UNIDADE' ")
        TextoSQL.AppendLine("ELSE MIN(DS_UNIDADE) END AS DS_UNIDADE ")
        TextoSQL.AppendLine("FROM (")

        ' The inner union depends on three flags. In PDV mode only billing note items and PDV
        ' items are read. Otherwise X_BLOCO_K adds the block K views. X_C170_MODELO_55 adds model
        ' 65 PDV items and keeps rows with CD_SINTEGRA = 55; when it is off those rows are
        ' excluded from billing and issued notes.
        If X_PDV = False Then
            If CBool(Me.TbConfiguracoes.Fields("X_BLOCO_K").Value) Then
                If CBool(TbConfiguracoes.Fields("X_C170_MODELO_55").Value) Then
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS                    WHERE ({0}) UNION", FiltroPDV))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS_MODELO_65          WHERE ({0}) UNION", FiltroPDV))
                    ' Purchase entry items only count when CD_STATUS = 2.
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS WHERE ({0}) AND (CD_STATUS = 2) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) UNION", Filtro))
                    ' This view is filtered by FiltroK and the current user's code rather than by
                    ' Filtro.
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K_REG0200                    WHERE ({0}) AND (CD_USUARIO = {1} ) UNION", FiltroK, Codigo_Usuario))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220E_REG0200                WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220S_REG0200                WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K230                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235_REG0200_SUB             WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K250                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255_REG0200SUBST            WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS         WHERE ({0})", Filtro))
                Else
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS                    WHERE ({0}) UNION", FiltroPDV))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS WHERE ({0}) AND (CD_STATUS = 2) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) AND (CD_SINTEGRA <> 55) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K_REG0200                    WHERE ({0})  AND (CD_USUARIO = {1}) UNION", FiltroK, Codigo_Usuario))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220E_REG0200                WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220S_REG0200                WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K230                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235_REG0200_SUB             WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K250                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255                         WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255_REG0200SUBST            WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS         WHERE ({0}) AND (CD_SINTEGRA <> 55) GROUP BY DS_UNIDADE_ABREVIATURA, DS_UNIDADE", Filtro))
                End If
            Else
                If CBool(TbConfiguracoes.Fields("X_C170_MODELO_55").Value) Then
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS                    WHERE ({0}) UNION", FiltroPDV))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS_MODELO_65          WHERE ({0}) UNION", FiltroPDV))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS WHERE ({0}) AND (CD_STATUS = 2) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS         WHERE ({0}) GROUP BY DS_UNIDADE_ABREVIATURA, DS_UNIDADE", Filtro))
                Else
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS                    WHERE ({0}) UNION", FiltroPDV))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS WHERE ({0}) AND (CD_STATUS = 2) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) AND (CD_SINTEGRA <> 55) UNION", Filtro))
                    TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS         WHERE ({0}) AND (CD_SINTEGRA <> 55) GROUP BY DS_UNIDADE_ABREVIATURA, DS_UNIDADE", Filtro))
                End If
            End If
        Else
            TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS WHERE ({0}) UNION", Filtro))
            TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_ABREVIATURA, DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_PDV_ITENS               WHERE ({0}) GROUP BY DS_UNIDADE_ABREVIATURA, DS_UNIDADE", FiltroPDV))
        End If

        ' The grouping here collapses duplicates coming from different views into one row per
        ' abbreviation.
        TextoSQL.AppendLine(") AS UnidadesCombinadas GROUP BY DS_UNIDADE_ABREVIATURA")


        Funcoes.Abrir_RecordSet(TbExportarUnidades, TextoSQL.ToString())

        ' Registro0190 records whether this first pass produced rows; the conversion pass depends
        ' on it.
        If TbExportarUnidades.RecordCount > 0 Then

            ProgressBar.Visible = True
            ProgressBar.Value = 0
            TotalLinhasRegistro0190 += TbExportarUnidades.RecordCount
            ProgressBar.Maximum = TbExportarUnidades.RecordCount
            Registro0190 = True

            While TbExportarUnidades.EOF = False

                st_Status.Text = "Aguarde... Gerando Dados das Unidades."
                Application.DoEvents()

                TextSped.Append("|")
                TextSped.Append("0190")
                TextSped.Append("|")
                ' Runs of spaces collapse to one and the ends are trimmed, so "CX  12 " becomes
                ' "CX 12". The description also loses CR/LF pairs so a record cannot span two
                ' lines.
                TextSped.Append(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_ABREVIATURA").Value), " +", " ")))
                TextSped.Append("|")
                TextSped.Append(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE").Value), " +", " ")).Replace(vbCrLf, ""))
                TextSped.Append("|")
                TextSped.AppendLine()

                ' The first abbreviation starts the list with no comma. Later ones are appended as
                ' " , 'X'" with single quotes doubled. For example, UN then P'C gives 'UN' ,
                ' 'P''C', which is valid SQL text for the NOT IN clauses below.
                If Trim(FiltroUnidades) = "" Then
                    FiltroUnidades = "'" & Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_ABREVIATURA").Value), " +", " ")).Replace("'", "''") & "'"
                Else
                    FiltroUnidades &= " , '" & Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_ABREVIATURA").Value), " +", " ")).Replace("'", "''") & "'"
                End If

                Me.ProgressBar.Value += 1
                TbExportarUnidades.MoveNext()

            End While

        End If

        ' Only runs when the first pass wrote rows, so FiltroUnidades is non-empty here and the
        ' NOT IN lists built below are never empty.
        If Registro0190 Then

            st_Status.Text = "Aguarde... Pesquisando Dados das Unidades Conversão."
            Application.DoEvents()

            ' State 1 is adStateOpen; the recordset must be closed before it can be reopened with
            ' the next query.
            If TbExportarUnidades.State = 1 Then TbExportarUnidades.Close()

            TextoSQL.Clear()

            ' Conversion units are read only when the conversion factor is above zero and the
            ' conversion description is neither null nor empty. Abbreviations already written are
            ' excluded, and MIN picks one description per remaining abbreviation.
            TextoSQL.AppendLine("SELECT DS_UNIDADE_CONVERSAO_ABREVIATURA, MIN(DS_UNIDADE) AS DS_UNIDADE FROM (")

            ' In PDV mode only billing note items are searched for conversion units; otherwise
            ' purchase entries and issued notes are added. Rows with CD_SINTEGRA = 55 are excluded
            ' from both note views regardless of the X_C170_MODELO_55 flag.
            If X_PDV = False Then
                TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_COMPRAS_ENTRADAS_ITENS WHERE ({0}) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA NOT IN ({1})) AND (NR_FATOR_CONVERSAO > 0) AND (DS_UNIDADE_CONVERSAO IS NOT NULL) AND (DS_UNIDADE_CONVERSAO <> '') UNION", Filtro, FiltroUnidades))
                TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA NOT IN ({1})) AND (NR_FATOR_CONVERSAO > 0) AND (DS_UNIDADE_CONVERSAO IS NOT NULL) AND (DS_UNIDADE_CONVERSAO <> '') AND (CD_SINTEGRA <> 55) UNION", Filtro, FiltroUnidades))
                TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_EMITIDAS_ITENS         WHERE ({0}) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA NOT IN ({1})) AND (NR_FATOR_CONVERSAO > 0) AND (DS_UNIDADE_CONVERSAO IS NOT NULL) AND (DS_UNIDADE_CONVERSAO <> '') AND (CD_SINTEGRA <> 55) GROUP BY DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO", Filtro, FiltroUnidades))
            Else
                TextoSQL.AppendLine(String.Format("SELECT DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_ITENS      WHERE ({0}) AND (DS_UNIDADE_CONVERSAO_ABREVIATURA NOT IN ({1})) AND (NR_FATOR_CONVERSAO > 0) AND (DS_UNIDADE_CONVERSAO IS NOT NULL) AND (DS_UNIDADE_CONVERSAO <> '') AND (CD_SINTEGRA <> 55) GROUP BY DS_UNIDADE_CONVERSAO_ABREVIATURA, DS_UNIDADE_CONVERSAO", Filtro, FiltroUnidades))
            End If

            TextoSQL.AppendLine(") AS UnidadesConversao GROUP BY DS_UNIDADE_CONVERSAO_ABREVIATURA")

            Funcoes.Abrir_RecordSet(TbExportarUnidades, TextoSQL.ToString())

            If TbExportarUnidades.RecordCount > 0 Then

                ProgressBar.Visible = True
                ' The progress bar is reset and resized for this pass, while
                ' TotalLinhasRegistro0190 keeps accumulating across passes.
                ProgressBar.Value = 0
                ProgressBar.Maximum = TbExportarUnidades.RecordCount
                TotalLinhasRegistro0190 += TbExportarUnidades.RecordCount

                While TbExportarUnidades.EOF = False

                    st_Status.Text = "Aguarde... Gerando Dados das Unidades Conversão."
                    Application.DoEvents()

                    TextSped.Append("|")
                    TextSped.Append("0190")
                    TextSped.Append("|")
                    TextSped.Append(RTrim(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_CONVERSAO_ABREVIATURA").Value), " +", " "))))
                    TextSped.Append("|")
                    TextSped.Append(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE").Value), " +", " ")).Replace(vbCrLf, ""))
                    TextSped.Append("|")
                    TextSped.AppendLine()

                    ' Conversion abbreviations are added to the same list so the inventory pass
                    ' also skips them.
                    If Trim(FiltroUnidades) = "" Then
                        FiltroUnidades = "'" & Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_CONVERSAO_ABREVIATURA").Value), " +", " ")).Replace("'", "''") & "'"
                    Else
                        FiltroUnidades &= " , '" & Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_CONVERSAO_ABREVIATURA").Value), " +", " ")).Replace("'", "''") & "'"
                    End If

                    Me.ProgressBar.Value += 1
                    TbExportarUnidades.MoveNext()

                End While
            End If
        End If

        ' The builder is emptied here as well, because the inventory pass may run even when the
        ' conversion pass did not.
        TextoSQL.Clear()

        ' The inventory pass runs only when the search parameters carry an inventory date. It
        ' reads the H010 view for this user, branch and company, keeping only positions with stock
        ' above zero.
        If Me.ParametroPesquisa.DataInventario.HasValue Then

            If TbExportarUnidades.State = 1 Then TbExportarUnidades.Close()

            ' If the earlier passes wrote nothing, the NOT IN clause is left out rather than built
            ' with an empty list. ISNULL turns a null abbreviation or description into an empty
            ' string, so the CStr calls below receive text.
            If Trim(FiltroUnidades) <> "" Then
                TextoSQL.AppendLine(String.Format("SELECT ISNULL(DS_UNIDADE_ABREVIATURA, '') AS DS_UNIDADE_ABREVIATURA, ISNULL(MIN(DS_UNIDADE), '') AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 WHERE (CD_USUARIO = {0}) AND (CD_FILIAL = {1}) AND (CD_EMPRESA = {2}) AND (NR_ESTOQUE_POSICAO > 0) AND DS_UNIDADE_ABREVIATURA NOT IN({3}) GROUP BY DS_UNIDADE_ABREVIATURA", Codigo_Usuario, Me.ParametroPesquisa.CodigoFilial, Me.ParametroPesquisa.CodigoEmpresa, FiltroUnidades))
            Else
                TextoSQL.AppendLine(String.Format("SELECT ISNULL(DS_UNIDADE_ABREVIATURA, '') AS DS_UNIDADE_ABREVIATURA, ISNULL(MIN(DS_UNIDADE), '') AS DS_UNIDADE FROM DBO.SEL_EXPORTA_SPED_FISCAL_H010 WHERE (CD_USUARIO = {0}) AND (CD_FILIAL = {1}) AND (CD_EMPRESA = {2}) AND (NR_ESTOQUE_POSICAO > 0) GROUP BY DS_UNIDADE_ABREVIATURA", Codigo_Usuario, Me.ParametroPesquisa.CodigoFilial, Me.ParametroPesquisa.CodigoEmpresa))
            End If

            Funcoes.Abrir_RecordSet(TbExportarUnidades, TextoSQL.ToString())

            If TbExportarUnidades.RecordCount > 0 Then

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = TbExportarUnidades.RecordCount
                TotalLinhasRegistro0190 += TbExportarUnidades.RecordCount

                ' Abbreviations from this pass are not added to FiltroUnidades, since no later
                ' query in the method reads it.
                While TbExportarUnidades.EOF = False

                    st_Status.Text = "Aguarde... Gerando Dados das Unidades Conversão."
                    Application.DoEvents()

                    TextSped.Append("|")
                    TextSped.Append("0190")
                    TextSped.Append("|")
                    TextSped.Append(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE_ABREVIATURA").Value), " +", " ")))
                    TextSped.Append("|")
                    TextSped.Append(Trim(System.Text.RegularExpressions.Regex.Replace(CStr(TbExportarUnidades.Fields("DS_UNIDADE").Value), " +", " ")).Replace(vbCrLf, ""))
                    TextSped.Append("|")
                    TextSped.AppendLine()

                    Me.ProgressBar.Value += 1
                    TbExportarUnidades.MoveNext()

                End While

            End If

        End If

    End Sub

#End Region

End Class
